Imports System.Drawing.Printing

Public Class PrintTests

    ''' <summary>Where the PDF printer (CUPS with cups-pdf, the default printer of the test machine) puts its output.</summary>
    Private Shared ReadOnly PdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF")

    <Fact>
    Public Sub PrintListPreviewsAndPrintsChosenColumnsInChosenOrientation()
        Dim before As Integer = If(Directory.Exists(PdfDir), Directory.GetFiles(PdfDir, "*.pdf").Length, 0)
        Dim sPath As String = EditorTests.WriteList("Print " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".tpl", 80)
        Ui.Run(Sub()
                   Dim dlg As TPParticipantListLib.TPPartInfoDialog = EditorTests.OpenEditor(sPath)
                   Dim f As New TPParticipantListLib.frmPrintList(Ui.Ctl(Of DataGridView)(dlg, "PLGridView"), "Members.tpl")
                   f.Show()
                   Dim lv As ListView = Ui.Ctl(Of ListView)(f, "lvFields")
                   ' The first four fields come checked; leave out First Name.
                   Assert.Equal(4, lv.CheckedItems.Count)
                   lv.Items(2).Checked = False
                   Dim pages As New List(Of Integer)
                   Dim headers As String = Nothing
                   Ui.Answer = Function(frm)
                                   If TypeOf frm IsNot PrintPreviewDialog Then Return False
                                   Dim doc As PrintDocument = CType(frm, PrintPreviewDialog).Document
                                   Dim printed As DataGridView = Ui.GetValue(Ui.GetValue(f, "mGridPrinter"), "mGrid")
                                   headers = String.Join(",", printed.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
                                   Dim n As Integer = 0
                                   AddHandler doc.PrintPage, Sub(s, e) n += 1
                                   doc.PrintController = New PreviewPrintController
                                   doc.Print()
                                   pages.Add(n)
                                   Assert.Equal("Members", doc.DocumentName)
                                   frm.Close()
                                   Return True
                               End Function
                   Ui.Click(f, "btnPreview_Click")
                   Ui.Ctl(Of ComboBox)(f, "cboPage").SelectedIndex = 1
                   Ui.Click(f, "btnPreview_Click")
                   Assert.Equal("Device ID,Last Name,Voting Weight", headers)
                   Assert.True(pages(0) >= 2)
                   Assert.True(pages(1) > pages(0))
                   Ui.Answer = Function(frm)
                                   If frm.GetType.Name <> "DialogForm" OrElse TypeOf Ui.GetValue(frm, "owner") IsNot PrintDialog Then Return False
                                   frm.DialogResult = DialogResult.OK
                                   Return True
                               End Function
                   Ui.Click(f, "btnPrint_Click")
               End Sub)
        ' The printer writes the job as a PDF file.
        Dim until As Date = Now.AddSeconds(20)
        While Now < until AndAlso (Not Directory.Exists(PdfDir) OrElse Directory.GetFiles(PdfDir, "*.pdf").Length = before)
            Threading.Thread.Sleep(200)
        End While
        Assert.Equal(before + 1, Directory.GetFiles(PdfDir, "*.pdf").Length)
    End Sub

End Class
