Imports System.Drawing.Printing

''' <summary>
''' Draws the rows of a DataGridView onto pages: the title and print date on top, then a header
''' row and as many grid rows as fit the page margins. Columns are printed in display order and
''' scaled to the page width.
''' </summary>
Public Class DataGridViewPrinter

    Private mGrid As DataGridView
    Private mDocument As PrintDocument
    Private mTitle As String
    Private mColumns As New List(Of DataGridViewColumn)
    Private mWidths As New List(Of Single)
    Private mNextRow As Integer
    Private mPage As Integer
    Private mTitleFont As New Font("Tahoma", 14, FontStyle.Bold)
    Private mHeaderFont As New Font("Tahoma", 9, FontStyle.Bold)
    Private mCellFont As New Font("Tahoma", 9)

    Public Sub New(ByVal grid As DataGridView, ByVal document As PrintDocument, ByVal title As String)
        mGrid = grid
        mDocument = document
        mTitle = title
        For Each oCol As DataGridViewColumn In grid.Columns
            If oCol.Visible Then mColumns.Add(oCol)
        Next
        mColumns.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
    End Sub

    Private Function CellText(ByVal col As DataGridViewColumn, ByVal value As Object) As String
        If value Is Nothing OrElse value Is DBNull.Value Then Return ""
        ' Group (check box) cells print an X when checked.
        If TypeOf col Is DataGridViewCheckBoxColumn Then Return IIf(value.ToString.ToUpper = "TRUE", "X", "")
        Return value.ToString
    End Function

    Private Sub MeasureColumns(ByVal g As Graphics, ByVal pageWidth As Single)
        Dim fTotal As Single = 0
        mWidths.Clear()
        For Each oCol As DataGridViewColumn In mColumns
            Dim fWidth As Single = g.MeasureString(oCol.HeaderText, mHeaderFont).Width
            For Each oRow As DataGridViewRow In mGrid.Rows
                fWidth = Math.Max(fWidth, g.MeasureString(CellText(oCol, oRow.Cells(oCol.Index).Value), mCellFont).Width)
            Next
            fWidth += 8
            mWidths.Add(fWidth)
            fTotal += fWidth
        Next
        ' Too wide for the page: every column shrinks in proportion.
        If fTotal > pageWidth Then
            For i As Integer = 0 To mWidths.Count - 1
                mWidths(i) = mWidths(i) * pageWidth / fTotal
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws the next page. Returns True while rows are left for another page.
    ''' </summary>
    Public Function DrawDataGridView(ByVal g As Graphics) As Boolean
        ' Under Mono a printer's Graphics places text in points whatever PageUnit is and sizes it
        ' as the screen does; lines follow PageUnit. On paper the page is measured as the preview
        ' measures it (on a screen bitmap) and drawn in points scaled to hundredths of an inch, so
        ' that text and lines land where the preview shows them.
        Dim gMeasure As Graphics = g
        If Not mDocument.PrintController.IsPreview AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
            gMeasure = Graphics.FromImage(New Bitmap(1, 1))
            g.PageUnit = GraphicsUnit.Point
            g.Transform = New Drawing2D.Matrix(0.72F, 0, 0, 0.72F, 0, 0)
        End If
        Dim rcPage As Rectangle = mDocument.DefaultPageSettings.Bounds
        Dim oMargins As Margins = mDocument.DefaultPageSettings.Margins
        Dim fLeft As Single = rcPage.Left + oMargins.Left
        Dim fTop As Single = rcPage.Top + oMargins.Top
        Dim fWidth As Single = rcPage.Width - oMargins.Left - oMargins.Right
        Dim fBottom As Single = rcPage.Bottom - oMargins.Bottom
        Dim fRowHeight As Single = mCellFont.GetHeight(gMeasure) + 6
        Dim fHeaderHeight As Single = mHeaderFont.GetHeight(gMeasure) + 6
        Dim oFormat As New StringFormat(StringFormatFlags.NoWrap)
        oFormat.Trimming = StringTrimming.EllipsisCharacter
        oFormat.LineAlignment = StringAlignment.Center

        If mPage = 0 Then MeasureColumns(gMeasure, fWidth)
        mPage += 1

        ' Title and date on every page.
        g.DrawString(mTitle, mTitleFont, Brushes.Black, fLeft, fTop)
        fTop += mTitleFont.GetHeight(gMeasure) + 2
        g.DrawString(Language.DISPLAYTEXT("PrintedOn:") & " " & Now.ToString, mCellFont, Brushes.Black, fLeft, fTop)
        fTop += fRowHeight + 4

        ' Header row.
        Dim x As Single = fLeft
        For i As Integer = 0 To mColumns.Count - 1
            Dim rc As New RectangleF(x, fTop, mWidths(i), fHeaderHeight)
            g.FillRectangle(Brushes.LightGray, rc)
            g.DrawRectangle(Pens.Black, rc.X, rc.Y, rc.Width, rc.Height)
            g.DrawString(mColumns(i).HeaderText, mHeaderFont, Brushes.Black, New RectangleF(rc.X + 3, rc.Y, rc.Width - 3, rc.Height), oFormat)
            x += mWidths(i)
        Next
        fTop += fHeaderHeight

        ' As many rows as fit; at least one per page so printing always advances.
        Dim iOnPage As Integer = 0
        While mNextRow < mGrid.Rows.Count AndAlso (iOnPage = 0 OrElse fTop + fRowHeight <= fBottom - fRowHeight)
            x = fLeft
            For i As Integer = 0 To mColumns.Count - 1
                Dim rc As New RectangleF(x, fTop, mWidths(i), fRowHeight)
                g.DrawRectangle(Pens.Gray, rc.X, rc.Y, rc.Width, rc.Height)
                g.DrawString(CellText(mColumns(i), mGrid.Rows(mNextRow).Cells(mColumns(i).Index).Value), mCellFont, Brushes.Black, New RectangleF(rc.X + 3, rc.Y, rc.Width - 3, rc.Height), oFormat)
                x += mWidths(i)
            Next
            fTop += fRowHeight
            mNextRow += 1
            iOnPage += 1
        End While

        ' Page number at the bottom.
        g.DrawString(CStr(mPage), mCellFont, Brushes.Black, fLeft + fWidth / 2, fBottom)
        If gMeasure IsNot g Then gMeasure.Dispose()

        Return mNextRow < mGrid.Rows.Count
    End Function

End Class
