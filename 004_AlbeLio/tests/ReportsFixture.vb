Imports System.Threading
Imports AlbeLio
Imports ClosedXML.Excel

''' <summary>
''' Runs the reports program's own code in this process: folders under a temporary root, the main
''' form created on an STA thread, and message boxes answered by a timer that records their text.
''' </summary>
Public Module Ui

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "reports-tests-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Messages As New List(Of String)
    Public AnswerYes As Boolean = True

    Public ReadOnly Property Docs As String
        Get
            Return Path.Combine(Root, "docs", "TurningPoint")
        End Get
    End Property

    Public ReadOnly Property AppData As String
        Get
            Return Path.Combine(Root, "appdata")
        End Get
    End Property

    ''' <summary>Points the program at the temporary folders, as its settings.xml does.</summary>
    Public Sub Prepare()
        Directory.CreateDirectory(AppData)
        Directory.CreateDirectory(Path.Combine(Root, "docs"))
        File.WriteAllText(Path.Combine(AppData, "settings.xml"), "<settings><tpsavepath>" & Path.Combine(Root, "docs") & "</tpsavepath></settings>")
        TPReportsOther.USERAPPDATA = AppData
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Root, "xdg"))
        Environment.SetEnvironmentVariable("OFFICE_STUB_OUT", Path.Combine(Root, "shown"))
    End Sub

    ''' <summary>Opens the main form (its Load builds the folders and lists the sessions), runs Body, closes the form.</summary>
    Public Sub WithMainForm(ByVal Body As Action(Of frmMain))
        Dim failure As Exception = Nothing
        Dim t As New Thread(
            Sub()
                Dim closer As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler closer.Tick, AddressOf CloseMessageBoxes
                closer.Start()
                Dim f As New frmMain()
                Try
                    f.Show()
                    Application.DoEvents()
                    Body(f)
                Catch ex As Exception
                    failure = ex
                Finally
                    closer.Stop()
                    TPReportsOther.m_bOnHold = False
                    f.Dispose()
                End Try
            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        If failure IsNot Nothing Then Throw New Exception("UI thread failed", failure)
    End Sub

    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is frmMain Then Continue For
            Dim text As String = String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text).Where(Function(s) s <> ""))
            Messages.Add(f.Text & ": " & text)
            Dim wanted As DialogResult() = If(AnswerYes, {DialogResult.Yes, DialogResult.OK}, {DialogResult.No, DialogResult.Cancel})
            Dim answer As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) wanted.Contains(b.DialogResult))
            If answer IsNot Nothing Then answer.PerformClick() Else f.Close()
        Next
    End Sub

    Public Function Find(Of T As Control)(ByVal f As Form, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Puts the test session into Current Report, as selecting it does.</summary>
    Public Function CurrentReport() As String
        Dim dir As String = Path.Combine(AppData, "Current Report")
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "TPSession.xml"), TestSession.SessionXml)
        TPReportsOther.m_sSessionName = "Quiz"
        Return dir
    End Function

    ''' <summary>Runs one report leaf in bundle mode and opens the workbook it saved.</summary>
    Public Function RunReport(ByVal f As frmMain, ByVal Leaf As String) As XLWorkbook
        Dim bundle As String = Path.Combine(AppData, "Bundle")
        Directory.CreateDirectory(bundle)
        For Each old As String In Directory.GetFiles(bundle)
            File.Delete(old)
        Next
        TPReportsOther.m_iReportBundNum = 0
        f.ReportSelection(Leaf, CurrentReport(), True)
        Dim saved As String() = Directory.GetFiles(bundle)
        Assert.True(saved.Length = 1, Leaf & " saved " & saved.Length & " workbooks")
        Return New XLWorkbook(saved(0))
    End Function

    ''' <summary>All non-empty cells of the visible sheets, as "Sheet!A1=value" lines.</summary>
    Public Function Dump(ByVal wb As XLWorkbook) As String
        Dim sb As New Text.StringBuilder
        For Each ws As IXLWorksheet In wb.Worksheets
            If ws.Visibility <> XLWorksheetVisibility.Visible Then Continue For
            For Each c As IXLCell In ws.CellsUsed()
                sb.AppendLine(ws.Name & "!" & c.Address.ToStringRelative() & "=" & c.GetFormattedString())
            Next
        Next
        Return sb.ToString()
    End Function

End Module
