' Keeps strings in insertion order while answering membership and position queries through a
' sorted map. Each string is stored twice: oData2 holds the order used for indexing and
' enumeration, and oData maps each string to its index in oData2. The two must therefore always
' change together. Strings must be unique and not Nothing, because they are keys of the sorted
' map.
Namespace TurningPoint
    ''' <summary>
    ''' A list of strings with a sorted index for fast lookups
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LookupList
        Implements IList(Of String)

        ''' <summary>
        ''' Maps each string to its position in oData2. Key lookup is a binary search, so Contains
        ''' and IndexOf take O(log n) time.
        ''' </summary>
        Private oData As New SortedList(Of String, Integer)
        Private oData2 As New List(Of String)

        Public Sub Add(ByVal item As String) Implements ICollection(Of String).Add
            ' The map is updated first, so a duplicate or Nothing item throws before oData2
            ' changes, keeping both in step. The stored index is the count before the add; for
            ' example, the third string gets index 2.
            oData.Add(item, oData.Count)
            oData2.Add(item)
        End Sub

        Public Sub Clear() Implements ICollection(Of String).Clear
            oData.Clear()
            oData2.Clear()
        End Sub

        Public Function Contains(ByVal item As String) As Boolean Implements ICollection(Of String).Contains
            Try
                ' A Nothing item makes ContainsKey throw, and that is reported here as False.
                ' IndexOf has no such catch and lets the exception through.
                Return oData.ContainsKey(item)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub CopyTo(ByVal array() As String, ByVal arrayIndex As Integer) Implements ICollection(Of String).CopyTo
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICollection(Of String).Count
            Get
                ' Read from the map, which always has the same number of entries as oData2 because
                ' Add and Clear update both.
                Return oData.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of String).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Function Remove(ByVal item As String) As Boolean Implements ICollection(Of String).Remove
        End Function

        Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            ' Enumeration follows insertion order from oData2, not the sorted order of the map.
            Return oData2.GetEnumerator()
        End Function

        Public Function IndexOf(ByVal item As String) As Integer Implements IList(Of String).IndexOf
            If oData.ContainsKey(item) Then
                Return oData(item)
            End If
            Return -1
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As String) Implements IList(Of String).Insert
        End Sub

        Default Public Property Item(ByVal index As Integer) As String Implements IList(Of String).Item
            Get
                Return oData2(index)
            End Get
            Set(ByVal value As String)
                ' The old key is removed before the new one is added, so setting an index to its
                ' current value succeeds. If the new value already exists elsewhere, the old
                ' mapping is restored and the exception is rethrown, and oData2 changes only after
                ' success. Example: with a at 0 and b at 1, setting index 1 to a fails and b keeps
                ' index 1.
                Dim oldValue As String = oData2(index)
                oData.Remove(oldValue)
                Try
                    oData.Add(value, index)
                Catch
                    oData.Add(oldValue, index)
                    Throw
                End Try
                oData2(index) = value
            End Set
        End Property

        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of String).RemoveAt
        End Sub

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oData2.GetEnumerator()
        End Function
    End Class
End Namespace
