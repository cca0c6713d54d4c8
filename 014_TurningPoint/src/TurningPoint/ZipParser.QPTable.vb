' Converts HTML table markup found in a shape's text into a native PowerPoint table on the last
' slide, then replaces that markup in the text with "[Table]". QPTable reads the markup one tag at
' a time and grows the table by rows and columns through the class fields m_oCurrentTable, m_iRow,
' m_iCol and m_bFirstRow. Each filled cell is passed to ReplaceHTMLTags for its inline tags.
' AddCorrectAnsInd maps a display name to an indicator kind and attaches it through
' m_oCAIndicators to question-type slides, and replaceChars escapes '&' and stray angle brackets.
' The m_tmrFormat timer handler resizes the TPQuestion and TPAnswers boxes on slides m_iStart
' through m_iStop, then sets m_bDone.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class ZipParser

    'table parameters

    Private Sub QPTable(ByRef oShape As PowerPoint.Shape, ByVal iBeginRange As Integer, ByVal iEndRange As Integer)
        Dim oTBLShape As PowerPoint.Shape
        Dim oTextRange As PowerPoint.TextRange

        ' The table starts as one row by one column at the slide's top-left corner, 200 by 50
        ' points; rows and columns are added as the markup is read.
        oTBLShape = PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Shapes.AddTable(1, 1, 0, 0, 200, 50)

        ' Row and column counters are class fields, reset so each table starts at row 0, column 0;
        ' m_bFirstRow lets the first <tr> reuse the row AddTable already created.
        m_bFirstRow = True
        m_iRow = 0
        m_iCol = 0

        m_oCurrentTable = oTBLShape.Table()

        ' The range starts at character iBeginRange of the shape's text, counted from 1 relative
        ' to the range start, and runs to the end of the text.
        oTextRange = oShape.TextFrame.TextRange.Characters(oShape.TextFrame.TextRange.Start + iBeginRange - 1, oShape.TextFrame.TextRange.Length - iBeginRange + 2)

        Dim sTableString As String
        Dim i As Integer
        Dim x As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sTag As String
        Dim bInTag As Boolean
        Dim iEmptySpaceIndex As Integer
        Dim bDone As Boolean
        Dim iTableCount As Integer

        iStart = -1
        iEnd = -1
        sTableString = ""
        iTableCount = 0
        ' Up to two closing tags are searched for, so a table nested one level inside another is
        ' taken whole: with two the cut ends after the second, otherwise after the first. The 8
        ' added to the index is the length of "</table>".
        iStart = oTextRange.Text.IndexOf("</table>")
        If iStart <> -1 Then iEnd = oTextRange.Text.IndexOf("</table>", iStart + 1)

        If iEnd <> -1 Then
            sTableString = oTextRange.Text.Substring(0, iEnd + 8)
        Else
            sTableString = oTextRange.Text.Substring(0, iStart + 8)
        End If
        ' oTextRange is narrowed to the same characters as sTableString so the final replacement
        ' covers only the table markup.
        oTextRange = oTextRange.Characters(1, sTableString.Length)

        sTag = ""
        bInTag = False
        i = 0
        x = 0
        iStart = 0
        bDone = False
        iEmptySpaceIndex = -1

        ' Each pass reads the tag starting at position i, which is expected to hold '<'.
        ' Recognised tags are removed from sTableString, so i stays put and the following text
        ' slides into place; anything else moves i forward to a later '<'.
        While Not bDone
            iStart = sTableString.IndexOf(">", i + 1)
            sTag = sTableString.Substring(i + 1, iStart - i)

            'case for where the tag has other attributes
            'ie <table border="1">

            iEmptySpaceIndex = sTableString.IndexOf(" ", i + 1)

            ' The tag name ends at '>' or at the first space after i, whichever comes first, so
            ' "<th>" gives "th" and "<td px="0">" gives "td".
            If (iStart < iEmptySpaceIndex Or iEmptySpaceIndex = -1) Then    ' <th>
                sTag = sTableString.Substring(i + 1, iStart - i - 1)
            Else                                                                  ' <th px="0">
                sTag = sTableString.Substring(i + 1, iEmptySpaceIndex - i - 1)
            End If

            Select Case sTag
                Case "table"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                    ' The count of opening table tags decides whether the cleanup after the loop
                    ' runs.
                    iTableCount = iTableCount + 1

                Case "/table"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                    ' The loop ends once the string no longer contains a "</table>".
                    If Not sTableString.Contains("</table>") Then bDone = True
                    If i > sTableString.Length Then m_bDone = True
                Case "tbody"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                Case "/tbody"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                Case "tr"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                    ' The first row already exists from AddTable; each later <tr> adds a row, and
                    ' every <tr> moves to the next row and restarts the column count.
                    If Not m_bFirstRow Then
                        m_oCurrentTable.Rows.Add()
                    Else
                        m_bFirstRow = False
                    End If
                    m_iRow = m_iRow + 1
                    m_iCol = 0
                Case "/tr"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                Case "th"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                Case "/th"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                    ' A closing cell tag fills the next column, adding a column when this row is
                    ' wider than the table so far. The cell text is everything before i, the
                    ' content left at the front after earlier tags and cells were removed; that
                    ' prefix is then cut and i reset to 0.
                    m_iCol = m_iCol + 1
                    If m_iCol > m_oCurrentTable.Columns.Count Then m_oCurrentTable.Columns.Add()

                    m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Text = sTableString.Substring(0, i)
                    sTableString = sTableString.Remove(0, i)
                    i = 0
                    ' Header cells use font size 18, and ReplaceHTMLTags then handles any inline
                    ' tags left in the cell's text.
                    m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Font.Size = 18
                    Me.ReplaceHTMLTags(m_oCurrentTable.Cell(m_iRow, m_iCol).Shape, False)
                Case "td"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                Case "/td"
                    sTableString = sTableString.Remove(i, iStart - i + 1)
                    bInTag = False
                    m_iCol = m_iCol + 1
                    If m_iCol > m_oCurrentTable.Columns.Count Then m_oCurrentTable.Columns.Add()

                    m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Text = sTableString.Substring(0, i)
                    sTableString = sTableString.Remove(0, i)
                    i = 0
                    ' Data cells use font size 10, against 18 for header cells.
                    m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Font.Size = 10
                    ' vbVerticalTab is the line break PowerPoint uses inside a paragraph. It is stripped
                    ' so a data cell holds one line.
                    m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Text = m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Text.ToString.Replace(vbVerticalTab, "")

                    Me.ReplaceHTMLTags(m_oCurrentTable.Cell(m_iRow, m_iCol).Shape, False)
                Case Else
                    ' Text and unrecognised tags are not removed; i moves to the next '<' after
                    ' this tag's '>'.
                    i = iStart + 1
                    i = sTableString.IndexOf("<", iStart + 1)
                    bInTag = True
            End Select
        End While

        'code to delete extra fields in tables generated
        If iTableCount > 1 Then
            ' With more than one table tag, the last column is deleted, then row 1 is deleted
            ' while its first cell is empty, then row 2 while its first cell is empty.
            m_oCurrentTable.Columns(m_oCurrentTable.Columns.Count).Delete()

            While m_oCurrentTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = ""
                m_oCurrentTable.Rows(1).Delete()
            End While

            While m_oCurrentTable.Cell(2, 1).Shape.TextFrame.TextRange.Text = ""
                m_oCurrentTable.Rows(2).Delete()
            End While
        End If
        ' The table markup from iBeginRange through its closing tag is replaced by the single
        ' placeholder "[Table]".
        oTextRange.Text = oTextRange.Text.Replace(oTextRange.Text, "[Table]")
        oTextRange = Nothing
    End Sub

    ''' <summary>
    ''' CI is compared with DISPLAYTEXT entries to pick an indicator kind; a name matching none
    ''' leaves ind at its default enum value.
    ''' </summary>
    Private Sub AddCorrectAnsInd(ByVal CI As String, ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        ' Any exception raised inside, from a tag lookup or from AddIndicator, is caught and
        ' ignored, so the caller never sees a failure.
        Try

            Dim i As Integer
            i = 1
            Dim ind As CAnsIndicator.CAIndicator
            Select Case CI
                Case DISPLAYTEXT("TBar-Rectangle")
                    ind = CAnsIndicator.CAIndicator.Rectangle
                Case DISPLAYTEXT("TBar-Checkmark")
                    ind = CAnsIndicator.CAIndicator.CheckMark
                Case DISPLAYTEXT("TBar-SmileyFace")
                    ind = CAnsIndicator.CAIndicator.Smiley
                Case DISPLAYTEXT("TBar-Star")
                    ind = CAnsIndicator.CAIndicator.Star
                Case DISPLAYTEXT("TBar-Arrow")
                    ind = CAnsIndicator.CAIndicator.Arrow
                Case DISPLAYTEXT("TBar-BlinkRec")
                    ind = CAnsIndicator.CAIndicator.RectBlink
            End Select
            ' Only slides with a SlideGUID tag that are not picture slides and whose SlideType is
            ' Q, E or F get an indicator; all other slides are left unchanged.
            If oSlide.Tags("SlideGUID") <> "" And oSlide.Tags("PictureSlide") <> "True" Then

                Select Case oSlide.Tags("SlideType")
                    Case "Q", "E", "F"
                        m_oCAIndicators.AddIndicator(oSlide, ind, "", False)
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Function replaceChars(ByVal sStr As String) As String
        ' '&' must be escaped first, or the '&' in the "&gt;" and "&lt;" added below would be
        ' escaped again. Only '<' or '>' next to a space, or written as "<>", are escaped, so tags
        ' like "<b>" pass through. For example, "a < b & c" becomes "a &lt; b &amp; c".
        sStr = sStr.Replace("&", "&amp;")
        sStr = sStr.Replace(" >", " &gt;")
        sStr = sStr.Replace("< ", "&lt; ")
        sStr = sStr.Replace("<>", "&lt;&gt;")
        Return sStr
    End Function

    Private Sub m_tmrFormat_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_tmrFormat.Tick
        ' The timer is stopped first so the formatting pass runs once per start instead of on
        ' every interval.
        m_tmrFormat.Stop()
        Dim i As Integer
        Dim x As Integer
        ' Each slide from m_iStart to m_iStop inclusive is selected and messages are pumped,
        ' letting PowerPoint finish pending work before the boxes are resized.
        For i = m_iStart To m_iStop
            PPApp.ActivePresentation.Slides(i).Select()
            System.Windows.Forms.Application.DoEvents()
            If PPApp.ActivePresentation.Slides(i).Tags("SlideGUID") <> "" Then
                ' AutoSize is cleared, then set to shape-to-fit repeatedly until it reads back
                ' that value, pumping messages between tries; AdjustTextbox then runs with True
                ' for the question box.
                PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion").TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                While PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion").TextFrame.AutoSize <> Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion").TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    System.Windows.Forms.Application.DoEvents()
                End While
                AdjustTextbox(PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion"), True)

                ' The question box is placed 14 points from the top of the slide.
                PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion").Top = 14
                ' TPAnswers is formatted only after a scan finds a shape with that name, using the
                ' same AutoSize loop with AdjustTextbox given False; slides without one skip this,
                ' and the scan stops at the first match.
                For x = 1 To PPApp.ActivePresentation.Slides(i).Shapes.Count
                    If PPApp.ActivePresentation.Slides(i).Shapes(x).Name = "TPAnswers" Then
                        PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers").TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                        While PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers").TextFrame.AutoSize <> Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                            PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers").TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                            System.Windows.Forms.Application.DoEvents()
                        End While
                        AdjustTextbox(PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers"), False)
                        Exit For
                    End If
                Next
            End If
        Next
        ' m_bDone is set once the whole slide range has been formatted.
        m_bDone = True
    End Sub

End Class
End Namespace
