Option Explicit On
Public Class MyComparer
    Implements System.Collections.IComparer

    Private iCol As Integer
    Private iOrder As Integer
    Private iSortType As Integer

    ''' <summary>
    ''' Defaults to column 0 in ascending text order, because Order 0 falls through to the ascending
    ''' branch.
    ''' </summary>
    Public Sub New()
        iCol = 0
        iOrder = 0
        iSortType = 1 ' TP_SORT_STRING
    End Sub

    Public Sub New(ByVal ColumnIndex As Integer, ByVal Order As Integer, ByVal SortType As Integer)
        iCol = ColumnIndex
        iOrder = Order
        iSortType = SortType
    End Sub
    ''' <summary>
    ''' Order 2 sorts descending and any other value ascending. A SortType other than 1, 2 or 3
    ''' leaves the result at 0, so every pair compares equal.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        Select Case iSortType
            Case 1 ' TP_SORT_STRING
                Select Case iOrder
                    Case 1 'sort ascending
                        Compare = String.Compare(CType(x, ListViewItem).SubItems(iCol).Text, CType(y, ListViewItem).SubItems(iCol).Text)
                    Case 2 'sort descending
                        ' Descending swaps the operands rather than negating the result.
                        Compare = String.Compare(CType(y, ListViewItem).SubItems(iCol).Text, CType(x, ListViewItem).SubItems(iCol).Text)
                    Case Else 'sort ascending
                        Compare = String.Compare(CType(x, ListViewItem).SubItems(iCol).Text, CType(y, ListViewItem).SubItems(iCol).Text)
                End Select
            Case 2 ' TP_SORT_DATE
                Dim tempX As ListViewItem
                Dim tempY As ListViewItem
                Dim DateX As Date
                Dim DateY As Date

                tempX = x
                tempY = y
                ' CDate parses with the current culture and throws on text it cannot read, which
                ' aborts the whole sort. Every row must hold a date in column iCol.
                DateX = CDate(tempX.SubItems(iCol).Text)
                DateY = CDate(tempY.SubItems(iCol).Text)
                Select Case iOrder
                    Case 1 'sort ascending
                        If DateX < DateY Then
                            Compare = -1
                        ElseIf DateX = DateY Then
                            Compare = 0
                        Else
                            Compare = 1
                        End If
                    Case 2 'sort descending
                        If DateX > DateY Then
                            Compare = -1
                        ElseIf DateX = DateY Then
                            Compare = 0
                        Else
                            Compare = 1
                        End If
                    Case Else 'sort ascending
                        If DateX < DateY Then
                            Compare = -1
                        ElseIf DateX = DateY Then
                            Compare = 0
                        Else
                            Compare = 1
                        End If
                End Select
            Case 3 ' TP_SORT_NUMBER
                Dim tempX As ListViewItem
                Dim tempY As ListViewItem
                Dim Numx As Double
                Dim Numy As Double

                tempX = x
                tempY = y
                ' Number order differs from text order. Here 9 sorts before 10, while a string
                ' sort puts "10" first. CDbl throws on empty or non-numeric text.
                Numx = CDbl(tempX.SubItems(iCol).Text)
                Numy = CDbl(tempY.SubItems(iCol).Text)
                Select Case iOrder
                    Case 1 'sort ascending
                        If Numx < Numy Then
                            Compare = -1
                        ElseIf Numx = Numy Then
                            Compare = 0
                        Else
                            Compare = 1
                        End If
                    Case 2 'sort descending
                        If Numx > Numy Then
                            Compare = -1
                        ElseIf Numx = Numy Then
                            Compare = 0
                        Else
                            Compare = 1
                        End If
                    Case Else 'sort ascending
                        If Numx < Numy Then
                            Compare = -1
                        ElseIf Numx = Numy Then
                            Compare = 0
                        Else
                            Compare = 1
                        End If
                End Select
        End Select

    End Function
End Class
