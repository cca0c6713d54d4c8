Imports System.Drawing.Printing
Imports System.Text.RegularExpressions

Public Class PrintTests

    ''' <summary>
    ''' Where the PDF printer (CUPS with cups-pdf, the default printer of the test machine) puts its
    ''' output: PDF/ in the user's home folder as the system names it (not $HOME).
    ''' </summary>
    Private Shared ReadOnly PdfDir As String = Path.Combine(File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(u) u(0) = Environment.UserName)(5), "PDF")

    <Fact>
    Public Sub PrintListPreviewsAndPrintsChosenColumnsInChosenOrientation()
        Dim start As Date = Now
        ' A title of digits: letter pairs such as "ff" print as one ligature, which the PDF's text does not spell out.
        Dim sTitle As String = "Members " & New Random().Next(100000, 1000000).ToString()
        Dim sPath As String = EditorTests.WriteList(sTitle & ".tpl", 3)
        Ui.Run(Sub()
                   Dim dlg As TPParticipantListLib.TPPartInfoDialog = EditorTests.OpenEditor(sPath)
                   Dim f As New TPParticipantListLib.frmPrintList(Ui.Ctl(Of DataGridView)(dlg, "PLGridView"), sTitle & ".tpl")
                   f.Show()
                   Dim lv As ListView = Ui.Ctl(Of ListView)(f, "lvFields")
                   ' The first four fields come checked; leave out First Name.
                   Assert.Equal(4, lv.CheckedItems.Count)
                   lv.Items(2).Checked = False
                   Dim headers As String = Nothing
                   Ui.Answer = Function(frm)
                                   If TypeOf frm IsNot PrintPreviewDialog Then Return False
                                   Dim printed As DataGridView = Ui.GetValue(Ui.GetValue(f, "mGridPrinter"), "mGrid")
                                   headers = String.Join(",", printed.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
                                   Assert.Equal(sTitle, CType(frm, PrintPreviewDialog).Document.DocumentName)
                                   frm.Close()
                                   Return True
                               End Function
                   Ui.Click(f, "btnPreview_Click")
                   Assert.Equal("Device ID,Last Name,Voting Weight", headers)
                   ' Landscape, printed to the printer the print dialog offers.
                   Ui.Ctl(Of ComboBox)(f, "cboPage").SelectedIndex = 1
                   Ui.Answer = Function(frm)
                                   If frm.GetType.Name <> "DialogForm" OrElse TypeOf Ui.GetValue(frm, "owner") IsNot PrintDialog Then Return False
                                   frm.DialogResult = DialogResult.OK
                                   Return True
                               End Function
                   Ui.Click(f, "btnPrint_Click")
               End Sub)
        ' The printer writes the job as a PDF file: the one holding this list's title.
        Dim sPdf As String = Nothing, sText As String = Nothing
        Dim until As Date = Now.AddSeconds(90)
        While sPdf Is Nothing AndAlso Now < until
            Threading.Thread.Sleep(500)
            If Not Directory.Exists(PdfDir) Then Continue While
            For Each sFile As String In Directory.GetFiles(PdfDir, "*.pdf").Where(Function(x) File.GetLastWriteTime(x) >= start.AddSeconds(-2))
                Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-bbox """ & sFile & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim s As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                If s.Contains(sTitle.Split(" "c)(1)) Then sPdf = sFile : sText = s
            Next
        End While
        Assert.True(sPdf IsNot Nothing, "no PDF with " & sTitle & " in " & PdfDir)
        File.Delete(sPdf)
        ' A landscape page with the chosen columns' header and every participant, in order.
        Dim page As Match = Regex.Match(sText, "<page width=""([\d.]+)"" height=""([\d.]+)""")
        Assert.True(Double.Parse(page.Groups(1).Value, Globalization.CultureInfo.InvariantCulture) > Double.Parse(page.Groups(2).Value, Globalization.CultureInfo.InvariantCulture))
        Dim words As String = String.Join(" ", Regex.Matches(sText, ">([^<]*)</word>").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        Assert.Matches("^" & sTitle & " .* Device ID Last Name Voting Weight 1A Name1 1 2A Name2 1 3A Name3 1 1$", words)
    End Sub

End Class
