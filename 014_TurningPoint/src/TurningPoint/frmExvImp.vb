' A question import wizard form. The user picks a test, bank or XML file. Tests and XML files are
' handed straight to a parser, while banks get a two-pass parse with a selection grid in between.
' For a bank, the file is converted to a temporary XML file, ExParse.FirstHalf marks usable
' questions, FillGrid counts them by type, and the user enters how many of each type to keep.
' btnCreate_Click then picks that many at random, rewrites the parser's use flags and calls
' SecondHalf. ShowWizard must run before the grid or buttons are used, since only it creates
' oExParser.
Option Strict Off
Option Explicit On
Imports System.IO

Namespace TurningPoint
Public Class frmExvImp

    '-------- Variables --------
    Structure QType
        ''' <summary>
        ''' Short type code compared against oExParser.QuesType entries, so it must match the
        ''' parser's codes exactly.
        ''' </summary>
        Dim abbrev As String
        ''' <summary>
        ''' Localized display name, also used to map grid rows back to their type, so each type's
        ''' text must be distinct.
        ''' </summary>
        Dim name As String
        ''' <summary>
        ''' Count of usable questions of this type found by FillGrid; it also sizes the random-pick
        ''' array in btnCreate_Click.
        ''' </summary>
        Dim amount As Integer
    End Structure
    ''' <summary>
    ''' Twelve entries, indexes 0 to 11, built in the constructor; loops elsewhere hardcode 11 as
    ''' the last index.
    ''' </summary>
    Public arrayTypes As QType()
    ''' <summary>
    ''' Sum of the Desired column, kept by Grid_CellValueChanged; zero makes Create offer to close
    ''' without importing.
    ''' </summary>
    Public totUsed As Integer 'Total number used
    Public evImporter As New EVENGINE2Lib.DataAccessClass
    ''' <summary>
    ''' Number of grid rows holding a question type; types with no usable questions get no row.
    ''' </summary>
    Public numRows As Integer = 0
    ''' <summary>
    ''' Folder where the temporary converted file exImportPrep.xml is written and later deleted.
    ''' </summary>
    Dim APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Contoso Software\DraleZa"
    Dim MYDOCS As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ''' <summary>
    ''' Created only for bank files in ShowWizard; FillGrid and btnCreate_Click read its curQues,
    ''' QuesType, use and usable members.
    ''' </summary>
    Dim oExParser As ExParse

    ''' <summary>
    ''' True while FillGrid writes cells, so CellValueChanged does not validate half-filled rows.
    ''' </summary>
    Dim bFilling As Boolean = False
    ''' <summary>
    ''' Seeded from the current second times the millisecond; drives the random question pick.
    ''' </summary>
    Dim rnd As New System.Random(DateAndTime.Now.Second * DateAndTime.Now.Millisecond)

    ''' <summary>
    ''' Sets localized captions, then builds the question-type table with all counts at zero for
    ''' FillGrid to raise.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '------Form Setup------
        InitializeComponent()
        SetFormText()
        totUsed = 0

        ' ReDim with 11 gives twelve slots, one per question type below.
        ReDim arrayTypes(11)

        With arrayTypes(0)
            .abbrev = "TF"
            .name = DISPLAYTEXT.item("EVImp-TrueFalse")
            .amount = 0
        End With

        With arrayTypes(1)
            .abbrev = "MTF"
            .name = DISPLAYTEXT.item("EVImp-ModTrueFalse")
            .amount = 0
        End With

        With arrayTypes(2)
            .abbrev = "MC"
            .name = DISPLAYTEXT.item("EVImp-MultiChoice")
            .amount = 0
        End With

        With arrayTypes(3)
            .abbrev = "MR"
            .name = DISPLAYTEXT.item("EVImp-MultiResp")
            .amount = 0
        End With

        With arrayTypes(4)
            .abbrev = "BI"
            .name = DISPLAYTEXT.item("EVImp-Bimodal")
            .amount = 0
        End With

        With arrayTypes(5)
            .abbrev = "YN"
            .name = DISPLAYTEXT.item("EVImp-YesNo")
            .amount = 0
        End With

        With arrayTypes(6)
            .abbrev = "NR"
            .name = DISPLAYTEXT.item("EVImp-NumericResp")
            .amount = 0
        End With

        With arrayTypes(7)
            .abbrev = "CO"
            .name = DISPLAYTEXT.item("EVImp-Completion")
            .amount = 0
        End With

        With arrayTypes(8)
            .abbrev = "MA"
            .name = DISPLAYTEXT.item("EVImp-Matching")
            .amount = 0
        End With

        With arrayTypes(9)
            .abbrev = "SA"
            .name = DISPLAYTEXT.item("EVImp-ShortAns")
            .amount = 0
        End With

        With arrayTypes(10)
            .abbrev = "PR"
            .name = DISPLAYTEXT.item("EVImp-Problem")
            .amount = 0
        End With

        With arrayTypes(11)
            .abbrev = "ES"
            .name = DISPLAYTEXT.item("EVImp-Essay")
            .amount = 0
        End With
    End Sub

    Private Sub SetFormText()
        btnCreate.Text = DISPLAYTEXT.Item("EVImp-Create")
        btnCancel.Text = DISPLAYTEXT.Item("Cancel")
        lblTotal.Text = DISPLAYTEXT.Item("EVImp-Total")
        Label1.Text = DISPLAYTEXT.Item("EVImp-NumQuesImp")
        QuesType.HeaderText = DISPLAYTEXT.Item("EVImp-QuesType")
        Available.HeaderText = DISPLAYTEXT.Item("EVImp-Available")
        Desired.HeaderText = DISPLAYTEXT.Item("EVImp-Desired")
        Me.Text = DISPLAYTEXT.Item("EVImp-QuesImpWiz")
    End Sub

    'Shows dialog to get user input, saves EV file in XML format
    'into data directory, asks parser to parser file, and erases XML file  
    Public Sub ShowWizard()
        Dim openFileD As New OpenFileDialog
        openFileD.Title = DISPLAYTEXT.Item("EVImp-OpenTestDlg")
        ' Start in a fixed program folder when it exists, otherwise in My Documents.
        If IO.Directory.Exists("C:\ExamView") Then
            openFileD.InitialDirectory = "C:\ExamView"
        Else
            openFileD.InitialDirectory = MYDOCS
        End If
        openFileD.Filter = DISPLAYTEXT.Item("EVImp-FilterAll") & " (*.tst;*.bnk;*.xml)|*.tst;*.bnk;*.xml|" _
        & DISPLAYTEXT.Item("EVImp-FilterTest") & " (*.tst)|*.tst|" _
        & DISPLAYTEXT.Item("EVImp-FilterBank") & " (*.bnk)|*.bnk|" _
        & DISPLAYTEXT.Item("EVImp-FilterXML") & "(*.xml)|*.xml"
        openFileD.FilterIndex = 1
        openFileD.RestoreDirectory = True
        ' The dialog rejects missing files, so LoadFile and parseXML only receive existing paths.
        openFileD.CheckFileExists = True
        openFileD.Multiselect = False

        If openFileD.ShowDialog = Windows.Forms.DialogResult.OK Then

            Me.Cursor = Cursors.WaitCursor

            'Make sure this new file is deleted before it starts 
            If File.Exists(APPDATA & "\exImportPrep.xml") Then
                ' Removes a leftover temporary file from an earlier import before converting; a
                ' failed delete is ignored.
                Try
                    File.Delete(APPDATA & "\exImportPrep.xml")
                Catch ex As Exception
                End Try
            End If

            ' Extension taken from the last dot and lower-cased, so "Quiz.TST" is handled as
            ' ".tst".
            Dim fileExt As String = openFileD.FileName.Substring(openFileD.FileName.LastIndexOf(".")).ToLowerInvariant()
            If fileExt = ".xml" Then
                ' XML needs no conversion and no selection step: the whole file goes to Parser and
                ' the form closes without being shown.
                Dim parserFix As New Parser(False)
                parserFix.parseXML(openFileD.FileName)
                parserFix = Nothing

                If File.Exists(APPDATA & "\exImportPrep.xml") Then
                    Try
                        File.Delete(APPDATA & "\exImportPrep.xml")
                    Catch ex As Exception
                    End Try
                End If

                Me.Close()
                Exit Sub

            ElseIf fileExt = ".tst" Then

                'Convert EXV file to XML version
                evImporter.LoadFile(openFileD.FileName)
                ' Converts the test to XML at the temporary path so Parser can read it; every
                ' question is parsed, with no selection grid.
                evImporter.SaveFile(APPDATA & "\exImportPrep.xml", EVENGINE2Lib.FileFormat.ev16XML)

                Dim parserEx As New Parser(False)
                parserEx.parseXML(APPDATA & "\exImportPrep.xml")
                parserEx = Nothing

                If File.Exists(APPDATA & "\exImportPrep.xml") Then
                    Try
                        File.Delete(APPDATA & "\exImportPrep.xml")
                    Catch ex As Exception
                    End Try
                End If

                Me.Close()
                Exit Sub

            ElseIf fileExt = ".bnk" Then

                evImporter.LoadFile(openFileD.FileName)
                ' Same conversion as for tests, but the result is only half-parsed so the user can
                ' choose what to keep.
                evImporter.SaveFile(APPDATA & "\exImportPrep.xml", EVENGINE2Lib.FileFormat.ev16XML)

                'do first parse to get the tot number of usable questions
                Dim oProgress As New frmProgress
                oExParser = New ExParse(oProgress)
                ' First pass fills the parser's per-question type codes and use flags, which
                ' FillGrid counts.
                oExParser.FirstHalf(APPDATA & "\exImportPrep.xml")

                FillGrid()
                Me.Cursor = Cursors.Default
                Grid.Focus()
                ' Modal; control returns here after Create or Cancel closes the form.
                ShowDialog()

            End If

        Else    'if import cancelled
            Me.Close()
        End If

    End Sub

    'fills question type rows of the dialog grid with the # usable ques
    Sub FillGrid()
        bFilling = True
        Dim tot As Integer = 0
        Dim i, j As Integer
        ' Each usable question adds one to the first type whose code matches; questions with
        ' unknown codes or use False are not counted. Example: codes MC, TF, MC with use True,
        ' True, False give MC 1 and TF 1.
        For i = 0 To oExParser.curQues - 1
            For j = 0 To 11     'for each question type
                If arrayTypes(j).abbrev = oExParser.QuesType(i) And oExParser.use(i) = True Then
                    arrayTypes(j).amount += 1
                    Exit For
                End If
            Next
        Next

        Dim totAvailable As Integer = 0
        i = 0
        Do While i <= 11
            If arrayTypes(i).amount > 0 Then
                numRows = numRows + 1

                ' A row is added only when the grid has fewer rows than needed.
                If Grid.RowCount < numRows Then
                    Grid.Rows.Add()
                End If
                Grid(0, numRows - 1).Value = arrayTypes(i).name
                Grid(1, numRows - 1).Value = arrayTypes(i).amount
                ' Desired starts at zero, so nothing is imported until the user enters counts.
                Grid(2, numRows - 1).Value = 0

                totAvailable = totAvailable + arrayTypes(i).amount
            End If
            i = i + 1
        Loop

        ' Shifts the total box left once more than eight rows are present.
        If numRows > 8 Then
            txtUseTot.Left = 197
        Else
            txtUseTot.Left = 215
        End If

        txtAvail.Text = totAvailable

        ' Lines Panel2 up beneath the Available column by matching its left edge and width to
        ' column 1.
        Panel2.Left = Grid.Columns(0).Width
        Panel2.Width = Grid.Columns(1).Width

        bFilling = False
    End Sub

    'if they press cancel in the dialog
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    'randomly selects the number of questions the user wants from the question types
    Private Sub btnCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCreate.Click
        Dim i, j As Integer

        ' Nothing chosen: Yes closes without importing, No leaves the wizard open.
        If totUsed = 0 Then
            If MsgBox(DISPLAYTEXT.Item("EVImp-MsgNoQuesSel"), MsgBoxStyle.YesNo, "DraleZa") = MsgBoxResult.Yes Then
                Me.Close()
            End If
            Exit Sub
        End If

        'save off what was the usable questions array
        i = 0
        ' Keeps the first-pass flags in prevUse, then clears every use flag so only questions
        ' picked below end up marked.
        Dim prevUse(oExParser.use.Length - 1) As Boolean
        For i = 0 To oExParser.use.Length - 1
            If oExParser.use(i) Then
                prevUse(i) = True
            Else
                prevUse(i) = False
            End If
            oExParser.use(i) = False
        Next

        i = 0
        For i = 0 To numRows - 1
            Dim n As Integer = 0
            Dim numQuesNeeded As Double

            j = 0
            While j <= 11
                ' Rows are matched to types by display name, since the grid holds names rather
                ' than codes.
                If Grid(0, i).Value = arrayTypes(j).name Then
                    n = Integer.Parse(Grid(2, i).Value)
                    Dim total As Integer = n
                    numQuesNeeded = n
                    ' One slot per usable question of this type, in file order; True marks a
                    ' random pick.
                    Dim idxarray(arrayTypes(j).amount - 1) As Boolean

                    For counter = 0 To arrayTypes(j).amount - 1
                        idxarray(counter) = False
                    Next

                    While total > 0
                        For counter = 0 To arrayTypes(j).amount - 1
                            ' Each pass gives every unmarked slot a chance of n / amount, and
                            ' passes repeat until the marks reach n. Example: amount 10 and n 3
                            ' give each slot a 0.3 chance per pass.
                            If rnd.NextDouble < (numQuesNeeded / arrayTypes(j).amount) And idxarray(counter) = False Then
                                total -= 1
                                idxarray(counter) = True
                            End If
                        Next
                    End While

                    Dim offset As Integer = 0

                    ' offset counts only questions of this type that were usable before, so slot
                    ' numbers follow the order FillGrid counted them in. Example: usable MC
                    ' questions at k = 2, 5, 9 map slots 0, 1, 2 to those indexes.
                    For k = 0 To oExParser.use.Length - 1
                        If oExParser.QuesType(k) = arrayTypes(j).abbrev And prevUse(k) Then
                            If idxarray(offset) Then
                                oExParser.use(k) = True
                                n -= 1
                                ' Stops once n questions are flagged, so extra slots marked in the
                                ' last pass are not used.
                                If n = 0 Then Exit For
                                idxarray(offset) = False
                            End If
                            offset += 1
                        End If
                    Next

                    Exit While
                End If
                j += 1
            End While
        Next


        ' Recounts usable from the new flags before the second pass reads them.
        oExParser.usable = 0
        For i = 0 To oExParser.use.Length - 1
            If oExParser.use(i) Then
                oExParser.usable += 1
            End If
        Next

        ' Disables the form so the grid and buttons can't be used while SecondHalf runs.
        Me.Enabled = False
        oExParser.SecondHalf()

        'Erase extra questions file
        If File.Exists(APPDATA & "\exImportPrep.xml") Then
            Try
                File.Delete(APPDATA & "\exImportPrep.xml")
            Catch ex As Exception
            End Try
        End If

        Me.Close()
    End Sub

    Private Sub Grid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellValueChanged
        ' Skipped while FillGrid is writing cells.
        If bFilling Then Exit Sub

        Dim tot As Integer = 0
        Dim i As Integer = 0
        ' Every row is revalidated and summed again, not just the changed cell.
        For i = 0 To numRows - 1
            Try
                Dim n As Integer = Integer.Parse(Grid(2, i).Value)
                Dim j As Integer = 0
                For j = 0 To 11
                    ' Desired must be from 0 to that type's available count; otherwise the cell
                    ' resets to 0 and the row is left out of the total.
                    If Grid(0, i).Value = arrayTypes(j).name AndAlso (n < 0 OrElse n > arrayTypes(j).amount) Then
                        MsgBox(DISPLAYTEXT.Item("EVImp-MsgNumQues"), MsgBoxStyle.Exclamation, "DraleZa")
                        Grid(2, i).Value = "0"
                        GoTo LoopEnd
                    End If
                Next

                tot += n

            Catch ew As Exception
                ' A non-integer entry is reset to 0 and not added to the total.
                MsgBox(DISPLAYTEXT.Item("EVImp-MustBeInt"), MsgBoxStyle.Exclamation, "DraleZa")
                Grid(2, i).Value = "0"
            End Try
LoopEnd:
        Next

        ' This total drives the zero check in btnCreate_Click.
        totUsed = tot
        txtUseTot.Text = tot
    End Sub
End Class
End Namespace
