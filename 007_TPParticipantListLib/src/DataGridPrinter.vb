Imports System.Drawing.Printing

''' <summary>
''' Prints a participant grid with a title: to a printer the user picks, or into a print preview.
''' The pages are drawn by DataGridViewPrinter; the orientation is the one chosen in frmPrintList.
''' </summary>
Public Class DataGridPrinter

    Private mGrid As DataGridView
    Private mTitle As String
    Private WithEvents mDocument As PrintDocument
    Private mGridPrinter As DataGridViewPrinter

    Public Sub New(ByVal grid As DataGridView, ByVal title As String)
        mGrid = grid
        mTitle = title
    End Sub

    Public Sub Print(ByVal action As PrintAction)
        mDocument = New PrintDocument
        mDocument.DocumentName = mTitle
        mDocument.DefaultPageSettings.Landscape = frmPrintList.Landscape

        Select Case action
            Case PrintAction.PrintToPreview
                Dim oPreview As New PrintPreviewDialog
                oPreview.Document = mDocument
                oPreview.Text = mTitle
                oPreview.ShowDialog()
                oPreview.Dispose()
            Case Else
                Dim oDialog As New PrintDialog
                oDialog.Document = mDocument
                If oDialog.ShowDialog = DialogResult.OK Then
                    ' The dialog may have changed the printer; the orientation stays as chosen.
                    mDocument.DefaultPageSettings.Landscape = frmPrintList.Landscape
                    mDocument.Print()
                End If
                oDialog.Dispose()
        End Select

        mDocument.Dispose()
        mDocument = Nothing
    End Sub

    Private Sub mDocument_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles mDocument.BeginPrint
        ' Each run (a preview, then perhaps a print from the preview) starts again at the first row.
        mGridPrinter = New DataGridViewPrinter(mGrid, mDocument, mTitle)
    End Sub

    Private Sub mDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles mDocument.PrintPage
        e.HasMorePages = mGridPrinter.DrawDataGridView(e.Graphics)
    End Sub

End Class
