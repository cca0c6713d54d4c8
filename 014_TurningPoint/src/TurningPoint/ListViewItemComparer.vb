Namespace TurningPoint
Friend Class ListViewItemComparer
    Implements System.Collections.IComparer
    Private iCol As Integer
    Private iOrder As Integer

    Public Sub New()
        iCol = 0
    End Sub

    Public Sub New(ByVal ColumnIndex As Integer, ByVal Order As Integer)
        iCol = ColumnIndex
        iOrder = Order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Sorts by the text of column iCol, descending when iOrder is SortOrder.Descending and ascending
        ' otherwise; each item needs a subitem at that index, or SubItems throws.
        If iOrder = SortOrder.Descending Then
            Return String.Compare(DirectCast(y, ListViewItem).SubItems(iCol).Text, DirectCast(x, ListViewItem).SubItems(iCol).Text)
        End If
        Return String.Compare(DirectCast(x, ListViewItem).SubItems(iCol).Text, DirectCast(y, ListViewItem).SubItems(iCol).Text)

    End Function

End Class
End Namespace
