Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports TurningPoint
Imports System
Imports System.Array
Imports System.Collections
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Namespace TurningPoint

Partial Public Class ZipParser
    ''' <summary>
    ''' Rewrites the shape's text in place, one tag per pass, until no "&lt;" is left. Every branch
    ''' must remove the "&lt;" found at startIndex; otherwise the While loop finds the same tag
    ''' again and never ends. TextRange positions are 1-based and Characters takes a start and a
    ''' length. Find returns Nothing when nothing matches, so reading Start on a failed Find throws.
    ''' bTitle only decides whether non-link image sources are recorded on CurSlideInfo.
    ''' </summary>
    Private Sub ReplaceHTMLTags(ByRef oShape As PowerPoint.Shape, ByVal bTitle As Boolean)
        Dim iCloseAnchor As Integer

        Dim iEndIndexOffset As Integer
        Dim endIndex As Integer
        Dim testindex As Integer
        Dim startIndex As Integer
        Dim spaceStart As Integer
        Dim tag As String
        Dim tmpRange As TextRange
        Dim bSuper As Boolean

        iEndIndexOffset = 0
        startIndex = -1
        endIndex = -1
        testindex = -1
        spaceStart = -1
        tmpRange = Nothing

        bSuper = False

        'loop through the parse and look for open tags...
        While oShape.TextFrame.TextRange.Text.Contains("<")            'loop while open tags still exist
            ' startIndex is the 1-based position of the first "<" in the whole text. Because
            ' earlier tags are already removed, this is always the leftmost tag still unprocessed.
            startIndex = oShape.TextFrame.TextRange.Find("<").Start         'get the first open tag 
            If startIndex > -1 Then                                         'if open tag is found...
                ' This is the first ">" after the "<", and it closes this tag. A "<" with no later
                ' ">" makes Find return Nothing, and reading Start throws.
                endIndex = oShape.TextFrame.TextRange.Find(">", startIndex).Start   'get the first closed tag
                Try
                    ' With no later space, Find returns Nothing and reading Start throws. The
                    ' catch then treats the tag name as ending at ">".
                    spaceStart = oShape.TextFrame.TextRange.Find(" ", startIndex).Start 'get the first space
                Catch ex As Exception                                       'no spaces then...
                    spaceStart = endIndex
                End Try

                ' The tag name is the text after "<" up to whichever comes first, ">" or a space.
                ' For example, "<b>" at 1 gives Characters(2, 1) = "b", and "<img src=..." gives
                ' Characters(2, 3) = "img".
                If (endIndex < spaceStart) Then                             'if begin tag is of the form <b>, then
                    tag = oShape.TextFrame.TextRange.Characters(startIndex + 1, endIndex - startIndex - 1).Text 'capture the tag
                Else                                                        'if begin tag is of the form <b style="">, then
                    tag = oShape.TextFrame.TextRange.Characters(startIndex + 1, spaceStart - startIndex - 1).Text 'capture the tag
                End If

                If tag.Contains(" ") Then                                   'if begin tag is of the form <img src="">, then
                    testindex = tag.IndexOf(" ")                         'get the first tag
                    tag = tag.Substring(0, testindex)                         'capture the tag
                End If

                Select Case tag.ToLower                                       'now do a case statement to search for specific tags...
                    Case "answerbreak"
                        oShape.TextFrame.TextRange.Replace("<answerbreak>", ControlChars.CrLf)
                    Case "br"
                        ' The range starts at the tag and extends past it, so Replace acts on the
                        ' first matching break tag at or after startIndex. vbVerticalTab is a line break
                        ' within the same paragraph.
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex)
                        If Val(PPApp.Version) < 12 Then
                            'XP or lower
                            If Not tmpRange.Find("<br>") Is Nothing Then
                                tmpRange.Replace("<br>", vbVerticalTab) 'line break
                            ElseIf Not tmpRange.Find("<br />") Is Nothing Then
                                tmpRange.Replace("<br />", vbVerticalTab)
                            ElseIf Not tmpRange.Find("<br/>") Is Nothing Then
                                tmpRange.Replace("<br/>", vbVerticalTab)
                            End If
                        Else
                            'Office 2007 up
                            If Not tmpRange.Find("<br>") Is Nothing Then
                                tmpRange.Replace("<br>", vbVerticalTab) 'line break
                            ElseIf Not tmpRange.Find("<br />") Is Nothing Then
                                tmpRange.Replace("<br />", vbVerticalTab)
                            ElseIf Not tmpRange.Find("<br/>") Is Nothing Then
                                tmpRange.Replace("<br/>", vbVerticalTab)
                            End If
                        End If
                        tmpRange = Nothing
                    Case "p"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex)
                        If Val(PPApp.Version) < 12 Then
                            'XP or lower
                            If Not tmpRange.Find("<p>") Is Nothing Then
                                tmpRange.Replace("<p>", vbVerticalTab)
                            Else
                                ' IndexOf is 0-based, so the first ">" sits at 1-based position
                                ' index + 1, and the tag length is index - startIndex + 2. For
                                ' example, "<p class=x>" at 1 has ">" at index 10, giving length
                                ' 11. This assumes no ">" appears in the text before this tag.
                                Dim iIndexFirstClosingP As Integer = oShape.TextFrame.TextRange.Text.IndexOf(">")
                                Dim sFirstClosingP As String = oShape.TextFrame.TextRange.Characters(startIndex, iIndexFirstClosingP - startIndex + 2).Text
                                tmpRange.Replace(sFirstClosingP, vbVerticalTab)
                            End If
                        Else
                            'Office 2007 Up
                            If Not tmpRange.Find("<p>") Is Nothing Then
                                tmpRange.Replace("<p>", vbVerticalTab)
                            Else
                                Dim iIndexFirstClosingP As Integer = oShape.TextFrame.TextRange.Text.IndexOf(">")
                                Dim sFirstClosingP As String = oShape.TextFrame.TextRange.Characters(startIndex, iIndexFirstClosingP - startIndex + 2).Text
                                tmpRange.Replace(sFirstClosingP, vbVerticalTab)
                            End If
                        End If
                        tmpRange = Nothing
                    Case "/p"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex)
                        If Val(PPApp.Version) < 12 Then
                            'XP or lower
                            If Not tmpRange.Find("</p>") Is Nothing Then
                                tmpRange.Replace("</p>", vbVerticalTab)
                            Else
                                Dim iIndexFirstClosingP As Integer = oShape.TextFrame.TextRange.Text.IndexOf(">")
                                Dim sFirstClosingP As String = oShape.TextFrame.TextRange.Characters(startIndex, iIndexFirstClosingP - startIndex + 2).Text
                                tmpRange.Replace(sFirstClosingP, vbVerticalTab)
                            End If
                        Else
                            'Office 2007 up
                            If Not tmpRange.Find("</p>") Is Nothing Then
                                tmpRange.Replace("</p>", vbVerticalTab)
                            Else
                                Dim iIndexFirstClosingP As Integer = oShape.TextFrame.TextRange.Text.IndexOf(">")
                                Dim sFirstClosingP As String = oShape.TextFrame.TextRange.Characters(startIndex, iIndexFirstClosingP - startIndex + 2).Text
                                tmpRange.Replace(sFirstClosingP, vbVerticalTab)
                            End If
                        End If
                        tmpRange = Nothing
                    Case "b" 'bold
                        endIndex = oShape.TextFrame.TextRange.Find("</b>").Start                    'find the closed tag
                        ' The span runs from the "<b" through the end of the first "</b>" in the
                        ' whole text. For example, with "<b>Hi</b>" at 1, "</b>" starts at 6, so
                        ' the length is 6 + 4 - 1 = 9. Bold is applied before the tags are
                        ' removed, and the remaining text keeps it. An unclosed tag makes Find
                        ' return Nothing, and reading Start throws.
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 4 - startIndex)    'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Font.Bold = True                                           'set it to bold font
                            tmpRange.Replace("<b>", "")                                         'remove the open tag
                            tmpRange.Replace("</b>", "")                                        'remove the closed tag
                        End If
                        tmpRange = Nothing                                                              'reset the text range
                        tmpRange = oShape.TextFrame.TextRange.Find("<b />") 'Do not consider this br tag
                        If Not tmpRange Is Nothing Then
                            tmpRange.Replace("<b />", "")
                        End If
                        tmpRange = Nothing
                    Case "i" 'italics
                        endIndex = oShape.TextFrame.TextRange.Find("</i>").Start                    'find the closed tag
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 4 - startIndex)    'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Font.Italic = True                                         'set it to italic font
                            tmpRange.Replace("<i>", "")                                         'remove the open tag
                            tmpRange.Replace("</i>", "")                                        'remove the closed tag
                        End If
                        tmpRange = Nothing
                    Case "u" 'underline
                        endIndex = oShape.TextFrame.TextRange.Find("</u>").Start
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 4 - startIndex)
                        If Not tmpRange Is Nothing Then
                            tmpRange.Font.Underline = True
                            tmpRange.Replace("<u>", "")
                            tmpRange.Replace("</u>", "")
                        End If
                        tmpRange = Nothing
                    Case "sup" 'superscript
                        Try
                            endIndex = oShape.TextFrame.TextRange.Find("</sup>").Start
                        Catch ex As Exception
                            endIndex = oShape.TextFrame.TextRange.Length - 7
                        End Try
                        If endIndex <> -1 Then
                            ' The length covers through the six characters of "</sup>". For
                            ' example, with "<sup>2</sup>" at 1, the closing tag is at 7, so the
                            ' length is 7 - 1 + 6 = 12.
                            tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 6)
                            bSuper = False
                        Else
                            Try
                                endIndex = oShape.TextFrame.TextRange.Find("</SUP>").Start
                            Catch ex As Exception
                                endIndex = oShape.TextFrame.TextRange.Text.Length - 7
                            End Try
                            If endIndex <> -1 Then
                                tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 6)
                                bSuper = True
                            End If
                        End If

                        If Not tmpRange Is Nothing Then
                            tmpRange.Font.Superscript = True
                            tmpRange.Replace("<sup>", "")
                            If bSuper Then
                                tmpRange.Replace("</SUP>", "")
                            Else
                                tmpRange.Replace("</sup>", "")
                            End If
                        End If
                        tmpRange = Nothing
                    Case "/sup"
                        ' A closing tag met on its own is removed from the six characters at
                        ' startIndex, six being the length of "</SUP>".
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, 6)
                        tmpRange = tmpRange.Replace("</SUP>", "")
                        tmpRange = Nothing
                    Case "sub"
                        Try
                            endIndex = oShape.TextFrame.TextRange.Find("</sub>").Start
                        Catch ex As Exception
                            endIndex = oShape.TextFrame.TextRange.Length - 7
                        End Try
                        If endIndex <> -1 Then
                            tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 6)
                            bSuper = False
                        Else
                            Try
                                endIndex = oShape.TextFrame.TextRange.Find("</SUB>").Start
                            Catch ex As Exception
                                endIndex = oShape.TextFrame.TextRange.Text.Length - 7
                            End Try
                            If endIndex <> -1 Then
                                tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 6)
                                bSuper = True
                            End If
                        End If

                        If Not tmpRange Is Nothing Then
                            tmpRange.Font.Subscript = True
                            tmpRange.Replace("<sub>", "")
                            If bSuper Then
                                tmpRange.Replace("</SUB>", "")
                            Else
                                tmpRange.Replace("</sub>", "")
                            End If
                        End If
                        tmpRange = Nothing
                    Case "/sub"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, 6)
                        tmpRange = tmpRange.Replace("</SUB>", "")
                        tmpRange = Nothing
                    Case "span"
                        If endIndex <> -1 Then
                            ' Removes the whole opening tag through its ">", attributes included.
                            ' The matching closing tag is handled on a later pass.
                            tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 1)
                            tmpRange.Replace(tmpRange.Text, "")
                            tmpRange = Nothing
                        End If
                    Case "/span"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 1)
                        tmpRange.Replace("</span>", "")
                        tmpRange = Nothing
                    Case "img"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 1)   'get the text between the open and closed image tags 
                        Dim spaceIndex As Integer
                        Dim quoteFirstIndex As Integer
                        Dim quoteSecondIndex As Integer
                        Dim srcStr As String = ""
                        Dim quoteStr As TextRange
                        'image tags can exist in the form of <img src="cat.gif">, <img src="cat.gif" />, <img src="cat.gif"/>, <img src="cat.gif" width="" height="" border="0">, etc.
                        spaceIndex = tmpRange.Find("src").Start                  'find the end of <img src="
                        ' Start of a sub-range counts from the beginning of the whole shape text,
                        ' not from the sub-range. That is why the range-level Find result can be
                        ' passed as the After position of the shape-level Find. The src value must
                        ' be double-quoted.
                        quoteFirstIndex = oShape.TextFrame.TextRange.Find(ControlChars.Quote, spaceIndex).Start    'find the end of <img src="
                        quoteSecondIndex = oShape.TextFrame.TextRange.Find(ControlChars.Quote, quoteFirstIndex).Start    'find the closed quote end of "
                        ' Takes the text strictly between the two quotes. For example, quotes at
                        ' 10 and 18 give Characters(11, 7).
                        quoteStr = oShape.TextFrame.TextRange.Characters(quoteFirstIndex + 1, quoteSecondIndex - quoteFirstIndex - 1) 'get between the quotes (cat.gif)
                        srcStr = quoteStr.Text.ToString()                                 'get the substring cat.gif

                        ' Only a source containing "http:" becomes a link, and the match is
                        ' case-sensitive. Every other source, including ones starting "https:",
                        ' goes to the image branch.
                        If srcStr.Contains("http:") Then                             'if image tags exist in the form <img src="http://...
                            'the original tags are being replaced with a filler string that makes the tag an actual hyperlink
                            tmpRange.Replace(tmpRange.Text.ToString, "[Image Link]")
                            ' After the Replace, tmpRange holds the placeholder, so "[" and "]"
                            ' bound the 12 characters of "[Image Link]". Those characters become
                            ' the clickable text.
                            startIndex = tmpRange.Find("[").Start                 'find the open [
                            endIndex = tmpRange.Find("]").Start                 'find the open ]
                            tmpRange = Nothing
                            tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 1)
                            tmpRange.ActionSettings(PpMouseActivation.ppMouseClick).Action = PpActionType.ppActionHyperlink
                            tmpRange.ActionSettings(PpMouseActivation.ppMouseClick).Hyperlink.Address = srcStr    'assign hyperlink
                            tmpRange = Nothing
                        Else
                            ' Only title text records image sources. The list is created on first
                            ' use, so it stays Nothing when no image is found.
                            If bTitle Then
                                If CurSlideInfo.QuesImages Is Nothing Then
                                    CurSlideInfo.QuesImages = New ArrayList()
                                End If
                                CurSlideInfo.QuesImages.Add(srcStr)
                            End If
                            tmpRange.Replace(tmpRange.Text.ToString, "[IMAGE]")

                        End If
                    Case "!--"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 1)
                        tmpRange.Replace(tmpRange.Characters(0, tmpRange.Text.Length).Text, "")
                        tmpRange = Nothing
                    Case "a"
                        iCloseAnchor = -1
                        iCloseAnchor = oShape.TextFrame.TextRange.Find("</a>").Start                           'find the </a> tag
                        ' The span runs from the "<" through the end of the first "</a>". For
                        ' example, with "<a href="u">go</a>" at 1, "</a>" starts at 15, so the
                        ' length is 15 - 1 + 4 = 18.
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, iCloseAnchor - startIndex + 4) 'get the text between the open and closed tags
                        If Not tmpRange Is Nothing Then
                            ' This is a 0-based offset within the span text. Substring(0, offset +
                            ' 1) is therefore exactly the opening tag; in the example above, the
                            ' offset is 11 and the substring has 12 characters.
                            iEndIndexOffset = tmpRange.Text.IndexOf(">", 0)                          'find the > tag starting at position 0
                            If iEndIndexOffset <> -1 Then                                                               'found it!
                                Dim spaceIndex As Integer
                                Dim quoteFirstIndex As Integer
                                Dim quoteSecondIndex As Integer
                                Dim quoteStr As TextRange
                                spaceIndex = tmpRange.Find("href").Start            'find the href tag
                                quoteFirstIndex = oShape.TextFrame.TextRange.Find(ControlChars.Quote, spaceIndex).Start 'find the first quote " after the href tag
                                quoteSecondIndex = oShape.TextFrame.TextRange.Find(ControlChars.Quote, quoteFirstIndex).Start 'find the closing quote
                                quoteStr = oShape.TextFrame.TextRange.Characters(quoteFirstIndex + 1, quoteSecondIndex - quoteFirstIndex - 1) 'extract the url
                                ' The hyperlink is set on the whole span before the tags are
                                ' stripped, so the visible text that remains keeps the link.
                                tmpRange.ActionSettings(PpMouseActivation.ppMouseClick).Action = PpActionType.ppActionHyperlink  'modify the range into a hyperlink
                                tmpRange.ActionSettings(PpMouseActivation.ppMouseClick).Hyperlink.Address = quoteStr.Text        'assign it the url
                                tmpRange.Replace(tmpRange.Text.Substring(0, iEndIndexOffset + 1), "") 'remove the opening <a href="url">
                                tmpRange.Replace("</a>", "") 'remove the closing </a>
                            End If
                        End If
                        tmpRange = Nothing
                    Case "table"
                        If bRespondus Then
                            tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                            Dim iStartQuote As Integer = -1
                            Dim iEndQuote As Integer = -1
                            Dim iNumberOfCols As Integer
                            ' Reads the column count from cols="N". The +6 skips the six
                            ' characters of cols=" to reach the first digit. A value that is not a
                            ' whole number makes CInt throw.
                            If Not tmpRange.Find("cols=" + ControlChars.Quote) Is Nothing Then     'try and find the cols tag
                                iStartQuote = tmpRange.Find("cols=" + ControlChars.Quote).Start 'start the stop quote that follows the cols tag
                            End If
                            If iStartQuote <> -1 Then
                                iEndQuote = oShape.TextFrame.TextRange.Find(ControlChars.Quote, iStartQuote + 6).Start 'search for the end quote starting after the cols tag
                                If iEndQuote <> -1 Then
                                    ' For example, a match at 20 and the closing quote at 27 give
                                    ' Characters(26, 1).
                                    iNumberOfCols = CInt(oShape.TextFrame.TextRange.Characters(iStartQuote + 6, iEndQuote - iStartQuote - 6).Text) 'pull the number of columns
                                Else
                                    iNumberOfCols = 0   'table contained "cols=" in the code somewhere
                                End If
                            Else
                                iNumberOfCols = 0 'table didn't contain "cols=" in the code somewhere
                            End If
                            Dim sShape As PowerPoint.Shape
                            If iNumberOfCols <> 0 Then                                                      'did the table have specified cols
                                ' Tables always go on the last slide of the active presentation,
                                ' starting as a single row. m_bFirstRow lets the first tr reuse
                                ' that row.
                                sShape = PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Shapes.AddTable(1, iNumberOfCols, 0, 0, 200, 50) 'yes
                                m_bFirstRow = True
                                m_oCurrentTable = sShape.Table
                            Else
                                sShape = PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Shapes.AddTable(1, 1, 0, 0, 200, 50) 'no
                                m_bFirstRow = True
                                m_oCurrentTable = sShape.Table
                            End If
                            If Not tmpRange Is Nothing Then
                                tmpRange.Replace(tmpRange.Text, "") 'replace the opening table tag
                            End If
                            m_iRow = 0
                            m_iCol = 0
                            tmpRange = Nothing
                        Else
                            tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex)
                            If Not ControlModule.m_bQuestionPoint Then 'TP slide
                                Dim sShape As PowerPoint.Shape
                                sShape = PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Shapes.AddTable(1, 1, 0, 0, 200, 50) 'no
                                m_bFirstRow = True
                                If Not m_oCurrentTable Is Nothing Then
                                    'do nothing
                                Else
                                    m_oCurrentTable = sShape.Table
                                End If
                                If Not tmpRange Is Nothing Then
                                    tmpRange.Replace(tmpRange.Text, "") 'replace the opening table tag
                                End If
                                m_iRow = 0
                                m_iCol = 0
                                tmpRange = Nothing
                            Else
                                Dim sRemoveText As String = ""
                                ' Substring is 0-based, hence startIndex - 1. The length endIndex
                                ' + 1 - startIndex covers the opening tag through its ">".
                                sRemoveText = oShape.TextFrame.TextRange.Text.Substring(startIndex - 1, endIndex + 1 - startIndex)
                                ' QPTable receives positions that are valid only while the tag
                                ' text is still present, so it must run before the removal below.
                                ' The String.Replace below removes every occurrence of that exact
                                ' tag text.
                                QPTable(oShape, startIndex, endIndex + 1 - startIndex)
                                oShape.TextFrame.TextRange.Text = oShape.TextFrame.TextRange.Text.Replace(sRemoveText, "")
                            End If
                        End If
                    Case "/table"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            ' The table markup is replaced by a text placeholder. The cell
                            ' contents now live only in the table shape.
                            tmpRange.Replace(tmpRange.Text, "[Table]") 'replace the closed table tag
                        End If
                        m_oCurrentTable.TableDirection = PpDirection.ppDirectionLeftToRight
                        tmpRange = Nothing

                        'now autofit the column widths based on the length of information the cell contains
                        Dim iLongest As Integer = 0
                        Dim oColumn As Microsoft.Office.Interop.PowerPoint.Column
                        Dim oCell As Microsoft.Office.Interop.PowerPoint.Cell
                        Dim iCellLength As Integer
                        ' iLongest is never reset between columns. Each column's width is
                        ' therefore the longest cell seen so far, times 14 points, and widths
                        ' never shrink from left to right. For example, a longest cell of 10
                        ' characters gives 140 points.
                        For Each oColumn In m_oCurrentTable.Columns
                            For Each oCell In oColumn.Cells
                                iCellLength = oCell.Shape.TextFrame.TextRange.Text.Length
                                If iCellLength > iLongest Then iLongest = iCellLength
                            Next
                            oColumn.Width = iLongest * 14
                        Next

                        Dim oRow As Microsoft.Office.Interop.PowerPoint.Row
                        For Each oRow In m_oCurrentTable.Rows

                            For Each oCell In oRow.Cells
                            Next
                            oRow.Height = 10
                        Next

                        'now handle the exporting of tables back out to word...reposition the table shape below the slide shape...and move to the bottom of the slide
                        Dim iMoveTableIndex As Integer = 0
                        Dim sMTShape As PowerPoint.Shape
                        For Each sMTShape In PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Shapes
                            If sMTShape.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                                ' Every table on the last slide is stacked from the bottom edge.
                                ' Each later table sits 20 points higher and 20 points further
                                ' right; for example, the second table gets Top = SlideHeight -
                                ' Height - 20 and Left = 20.
                                sMTShape.Top = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight) - sMTShape.Height - (iMoveTableIndex * 20)
                                sMTShape.Left = iMoveTableIndex * 20
                                iMoveTableIndex += 1
                            End If
                        Next

                        If Not bRespondus Then
                            ' Runs only after all cells are filled. It covers rows 1 to m_iRow and
                            ' columns 1 to m_iCol as left by the last row.
                            For iTblRowCounter As Integer = 1 To m_iRow
                                For iTblColCounter As Integer = 1 To m_iCol
                                    ReplaceSpecialCharacters(m_oCurrentTable.Cell(iTblRowCounter, iTblColCounter).Shape)
                                Next
                            Next
                        End If
                    Case "th", "/th"
                        Dim thEndIndex As Integer
                        thEndIndex = oShape.TextFrame.TextRange.Find("</th>").Start 'find the close tag
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, thEndIndex + 4 + 1) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Font.Bold = True 'set the font to bold
                            tmpRange.Replace("</th>", "")
                            tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, thEndIndex - startIndex)
                            If Not tmpRange Is Nothing Then
                                m_iCol += 1                                     'increment to get the current column
                                If Not bRespondus Then
                                    ' This follows the same column-growth rule as for td cells.
                                    If m_iCol > m_oCurrentTable.Columns.Count Then      'more rows than columns add a column
                                        m_oCurrentTable.Columns.Add()
                                    End If
                                End If
                                m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Text = tmpRange.Text.Substring(endIndex + 1 - startIndex)
                                m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Font.Size = 18
                                tmpRange.Replace(tmpRange.Text, "")
                            End If
                        End If
                        tmpRange = Nothing
                    Case "tr"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex)
                        If Not tmpRange Is Nothing Then
                            ' AddTable already created one empty row. The first tr after a table
                            ' tag reuses it, and only later rows are added.
                            If Not m_bFirstRow Then
                                'the first row is by default created but a blank table, so if a table, let's
                                'not add an extra row
                                m_oCurrentTable.Rows.Add()                          'add a row
                            Else
                                m_bFirstRow = False
                            End If
                            ' Cell() indexes are 1-based, so the row count doubles as the current
                            ' row index. m_iCol restarts at 0 so the first td becomes column 1.
                            m_iRow += 1                                         'go to the next row
                            m_iCol = 0
                            tmpRange.Replace(tmpRange.Text, "")                 'remove the opening tag, as we are done with it

                        End If
                        tmpRange = Nothing
                    Case "/tr"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Replace(tmpRange.Text, "")                 'remove the closed tag, as we are done with it
                        End If
                        tmpRange = Nothing
                    Case "td"
                        ' For example, with "<td>42</td>" at 1: endIndex is 4 and the opening tag
                        ' is removed. The text becomes "42</td>", the re-found "</td>" is at 3,
                        ' the 7-character range drops it, and Characters(1, 2) is "42".
                        testindex = oShape.TextFrame.TextRange.Find("</td>", startIndex).Start 'find the beginning of closing tag
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, testindex + 1 - startIndex + 4)
                        If Not tmpRange Is Nothing Then
                            m_iCol += 1                                         'increment to get the current column
                            Dim sChar As String = tmpRange.Characters(0, endIndex - startIndex + 1).Text
                            tmpRange.Replace(sChar, "")
                            ' A cell whose whole remaining text is "</td>" skips the copy step.
                            ' The cell then keeps whatever text it already had.
                            If Not oShape.TextFrame.TextRange.Text.Equals("</td>") Then
                                testindex = oShape.TextFrame.TextRange.Find("</td>", startIndex - 1).Start
                                tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, testindex - startIndex + 5)
                                tmpRange.Replace("</td>", "")
                                tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, testindex - startIndex)
                                If Not bRespondus Then
                                    ' When a cell index passes the current last column, the table
                                    ' grows by one column. Respondus tables skip this because
                                    ' their width comes from the cols attribute.
                                    If m_iCol > m_oCurrentTable.Columns.Count Then      'more rows than columns add a column
                                        m_oCurrentTable.Columns.Add()
                                    End If
                                End If
                                m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Text = tmpRange.Text
                                m_oCurrentTable.Cell(m_iRow, m_iCol).Shape.TextFrame.TextRange.Font.Size = 18
                            End If
                            ' Reformats the cell text by calling this method on the cell shape.
                            ' Passing False keeps images inside cells out of QuesImages. The call
                            ' shares m_iRow, m_iCol and m_oCurrentTable with this pass, so a table
                            ' tag inside a cell would reset the counters of the outer table.
                            ReplaceHTMLTags(m_oCurrentTable.Cell(m_iRow, m_iCol).Shape, False)
                            ' Removes the cell content from the source shape once it has been
                            ' copied into the table.
                            tmpRange.Replace(tmpRange.Text, "")
                        End If
                        tmpRange = Nothing
                    Case "div", "/div"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Replace(tmpRange.Text, "")                 'remove tag
                        End If
                        tmpRange = Nothing
                    Case "ul", "/ul"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            ' A list start or end is set off by two line breaks.
                            tmpRange.Replace(tmpRange.Text, vbVerticalTab & vbVerticalTab)     'add vertical tabs
                        End If
                        tmpRange = Nothing
                    Case "li", "/li"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            ' Each list item starts on a new line, indented by a tab.
                            tmpRange.Replace(tmpRange.Text, vbVerticalTab & vbTab) 'line break and tab to indicate new line
                        End If
                        tmpRange = Nothing
                    Case "font", "/font"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Replace(tmpRange.Text, "")
                        End If
                        tmpRange = Nothing
                    Case "su", "/su"  'empty tag used to indicate that the cell is too long and has been split into two
                        'let's delete it, as we don't need it
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Replace(tmpRange.Text, "")
                        End If
                        tmpRange = Nothing
                    Case "embed"
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex + 1 - startIndex) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Replace(tmpRange.Text, "[Embedded Link Removed]")
                        End If
                        tmpRange = Nothing
                    Case Else
                        tmpRange = oShape.TextFrame.TextRange.Characters(startIndex, endIndex - startIndex + 1) 'get the text between the open and closed tags 
                        If Not tmpRange Is Nothing Then
                            tmpRange.Replace(tmpRange.Text, "")
                        End If
                        Dim closeSpanIndex As Integer = -1
                        Dim closeSpanEnd As Integer = -1
                        ' The closing tag must match the case of the opening tag, because this
                        ' IndexOf is case-sensitive. IndexOf is 0-based, hence the +1. For
                        ' example, "x</q>" left after "<q>" is removed gives an index of 1 and an
                        ' end of 4, so Characters(2, 4) = "</q>".
                        closeSpanIndex = oShape.TextFrame.TextRange.Text.IndexOf("</" + tag)
                        If (closeSpanIndex >= 0) Then
                            closeSpanEnd = oShape.TextFrame.TextRange.Text.IndexOf(">", closeSpanIndex)
                            tmpRange = oShape.TextFrame.TextRange.Characters(closeSpanIndex + 1, closeSpanEnd - closeSpanIndex + 1) 'get the text between the closed tag and '>' 
                            If Not tmpRange Is Nothing Then
                                tmpRange.Replace(tmpRange.Text, "")
                            End If
                        End If
                        tmpRange = Nothing
                End Select
            End If
        End While
    End Sub


End Class
End Namespace
