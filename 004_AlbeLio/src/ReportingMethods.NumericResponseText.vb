' Formats one to three numeric keywords as a single answer, a braced range of two bounds, or an
' answer followed by a range; the second function adds localized labels fetched through
' DISPLAYTEXT.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports DraleZaDataClasses
Imports AlbeLio.Language

Partial Public Module ReportingMethods


    Private Function ReturnFormattedNumericResponseString(ByVal Keywords() As String) As String

        ' Only arrays of one to three keywords produce text; any other count returns an empty
        ' string.
        Select Case Keywords.Length
            Case 1
                ReturnFormattedNumericResponseString = Keywords(0)
            Case 2
                ReturnFormattedNumericResponseString = "{" & Keywords(0) & ", " & Keywords(1) & "}"
            Case 3
                ' Example: {"5", "4", "6"} becomes "5, {4, 6}".
                ReturnFormattedNumericResponseString = Keywords(0) & ", {" & Keywords(1) & ", " & Keywords(2) & "}"
            Case Else
                ReturnFormattedNumericResponseString = ""
        End Select

    End Function

    Private Function ReturnFormattedNumericResponseString2(ByVal Keywords() As String) As String

        ' Nothing counts as zero keywords, so it reaches Case Else and returns an empty string.
        Select Case If(Keywords Is Nothing, 0, Keywords.Length)
            Case 1
                ReturnFormattedNumericResponseString2 = DISPLAYTEXT("CorrectAnswer") & " " & Keywords(0)
            Case 2
                ReturnFormattedNumericResponseString2 = DISPLAYTEXT("Range") & " " & "{" & Keywords(0) & ", " & Keywords(1) & "}"
            Case 3
                ' Example: {"5", "4", "6"} becomes the CorrectAnswer label, " 5, ", the Range
                ' label, then " {4, 6}".
                ReturnFormattedNumericResponseString2 = DISPLAYTEXT("CorrectAnswer") & " " & Keywords(0) & ", " & DISPLAYTEXT("Range") & " " & "{" & Keywords(1) & ", " & Keywords(2) & "}"
            Case Else
                ReturnFormattedNumericResponseString2 = ""
        End Select

    End Function

End Module
