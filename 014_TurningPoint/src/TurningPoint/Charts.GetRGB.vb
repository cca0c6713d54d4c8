' Turns a numeric colour index into a System.Drawing.Color through a fixed lookup, as part of the
' Charts class that works with Excel charts through Office interop. GetRGB is private, so only
' members of Charts can call it, and it keeps no state, so calls may come in any order.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Namespace TurningPoint
Partial Public Class Charts

    Public Sub SetCorrectPoints2008(ByRef CurChart As Microsoft.Office.Interop.Excel.Chart, ByVal sAnswerValues As String, ByVal ChartType As TPChartType, ByVal ColorIndices As String, Optional ByVal oldNumAnswers As Integer = 0)

    End Sub

    ''' <summary>
    ''' Every matched index yields an opaque colour, because the three-argument FromArgb sets alpha
    ''' to 255. Indices 1 to 16 and 33 to 56 each have their own entry, 25 to 32 reuse earlier
    ''' entries, and any other value falls through to Case Else.
    ''' </summary>
    Private Function GetRGB(ByVal ColorIndex As Integer) As System.Drawing.Color
        ' Never assigned, so it keeps the default Color structure, Color.Empty, which is what Case
        ' Else hands back.
        Dim c As System.Drawing.Color
        Select Case ColorIndex
            Case 1
                Return System.Drawing.Color.FromArgb(0, 0, 0)
            Case 2
                Return System.Drawing.Color.FromArgb(255, 255, 255)
            Case 3
                Return System.Drawing.Color.FromArgb(255, 0, 0)
            Case 4
                Return System.Drawing.Color.FromArgb(0, 255, 0)
            ' Paired labels share one colour, so GetRGB(32) and GetRGB(5) both give (0, 0, 255).
            ' The same holds for 27 with 6, 26 with 7, 28 with 8, 30 with 9, 25 with 11, 29 with
            ' 13 and 31 with 14.
            Case 5, 32
                Return System.Drawing.Color.FromArgb(0, 0, 255)
            Case 6, 27
                Return System.Drawing.Color.FromArgb(255, 255, 0)
            Case 7, 26
                Return System.Drawing.Color.FromArgb(255, 0, 255)
            Case 8, 28
                Return System.Drawing.Color.FromArgb(0, 255, 255)
            Case 9, 30
                Return System.Drawing.Color.FromArgb(128, 0, 0)
            Case 10
                Return System.Drawing.Color.FromArgb(0, 128, 0)
            Case 11, 25
                Return System.Drawing.Color.FromArgb(0, 0, 128)
            Case 12
                Return System.Drawing.Color.FromArgb(128, 128, 0)
            Case 13, 29
                Return System.Drawing.Color.FromArgb(128, 0, 128)
            Case 14, 31
                Return System.Drawing.Color.FromArgb(0, 128, 128)
            Case 15
                Return System.Drawing.Color.FromArgb(192, 192, 192)
            Case 16
                Return System.Drawing.Color.FromArgb(128, 128, 128)
            ' Index 48 gives (150, 150, 150), a grey distinct from the (128, 128, 128) returned
            ' for 16.
            Case 33
                Return System.Drawing.Color.FromArgb(0, 204, 255)
            Case 34
                Return System.Drawing.Color.FromArgb(204, 255, 255)
            Case 35
                Return System.Drawing.Color.FromArgb(204, 255, 204)
            Case 36
                Return System.Drawing.Color.FromArgb(255, 255, 153)
            Case 37
                Return System.Drawing.Color.FromArgb(153, 204, 255)
            Case 38
                Return System.Drawing.Color.FromArgb(255, 153, 204)
            Case 39
                Return System.Drawing.Color.FromArgb(204, 153, 255)
            Case 40
                Return System.Drawing.Color.FromArgb(255, 204, 153)
            Case 41
                Return System.Drawing.Color.FromArgb(51, 102, 255)
            Case 42
                Return System.Drawing.Color.FromArgb(51, 204, 204)
            Case 43
                Return System.Drawing.Color.FromArgb(153, 204, 0)
            Case 44
                Return System.Drawing.Color.FromArgb(255, 204, 0)
            Case 45
                Return System.Drawing.Color.FromArgb(255, 153, 0)
            Case 46
                Return System.Drawing.Color.FromArgb(255, 102, 0)
            Case 47
                Return System.Drawing.Color.FromArgb(102, 102, 153)
            Case 48
                Return System.Drawing.Color.FromArgb(150, 150, 150)
            Case 49
                Return System.Drawing.Color.FromArgb(0, 51, 102)
            Case 50
                Return System.Drawing.Color.FromArgb(51, 153, 102)
            Case 51
                Return System.Drawing.Color.FromArgb(0, 51, 0)
            Case 52
                Return System.Drawing.Color.FromArgb(51, 51, 0)
            Case 53
                Return System.Drawing.Color.FromArgb(153, 51, 0)
            Case 54
                Return System.Drawing.Color.FromArgb(153, 51, 102)
            Case 55
                Return System.Drawing.Color.FromArgb(51, 51, 153)
            Case 56
                Return System.Drawing.Color.FromArgb(51, 51, 51)
            ' Zero, negatives, 17 through 24 and anything above 56 end up here and get
            ' Color.Empty. Its IsEmpty is True and its alpha is 0, so a caller can tell an
            ' unmapped index apart from black.
            Case Else
                Return c
        End Select
    End Function

End Class
End Namespace
