' Shared state and helpers for editing participant lists. The module holds the current language,
' the valid-field table, the checked group names and the delimiter strings. It maps localized
' column headers back to fixed English keys. ConvertToXml turns a participant grid into a
' participantlist XML file with a headeritems section and a participants section, and
' ConvertPListTo2008Format rewrites an existing list file into that same shape. Text2TPP reads an
' Excel, text or CSV file and passes its text to the import form. The remaining helpers adjust
' fonts and message boxes for the selected language and find a process's top-level window through
' user32.
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Module DataMethods
#Region "Variable Declarations"

    ''' <summary>
    ''' Values start at 1. Only Arabic switches m_bRightToLeft on, and only Dutch, French and
    ''' Portuguese change button fonts in FormatFormButtons.
    ''' </summary>
    Enum LangSelection
        English = 1
        Dutch = 2
        French = 3
        Japanese = 4
        Korean = 5
        Portuguese = 6
        Spanish = 7
        Czech = 8
        German = 9
        Russian = 10
        Arabic = 11
    End Enum

    ''' <summary>
    ''' Both key and value are the localized display text of a field name, so lookups work on what
    ''' the grid header shows in the current language.
    ''' </summary>
    Public ValidFields As New Hashtable
    Public m_oSettings As New Settings

    Public DEL1 As String = "|smicln|"
    Public DEL2 As String = "|cma|"
    Public DEL3 As String = "|slsh|"
    Public m_Clip As New ArrayList
    ''' <summary>
    ''' These user32 declarations are used only by ProcIDFromWnd and GetWinHandle below. GW_HWNDNEXT
    ''' asks GetWindow for the next window in Z order.
    ''' </summary>
    Public Declare Function GetParent Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    Public Const GW_HWNDNEXT As Byte = 2
    Public Declare Function GetWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal wCmd As Integer) As IntPtr
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As IntPtr, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As IntPtr, ByRef lpdwprocessid As Integer) As Integer
    Public m_PListFields As String
    Public m_PListGroups As String
    Public m_eLangSelection As LangSelection = LangSelection.English
    ''' <summary>
    ''' Derived on every read from m_eLangSelection, so changing the language takes effect at the
    ''' next TPMessageBox call.
    ''' </summary>
    Public ReadOnly Property m_bRightToLeft() As Boolean
        Get
            Select Case m_eLangSelection
                Case LangSelection.Arabic
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    ''' <summary>
    ''' ConvertToXml checks this list with the upper-cased group header text, so entries must be
    ''' stored upper-case to be marked checked.
    ''' </summary>
    Public m_aCheckedGroups As New ArrayList
    Public m_oGroupNames As New ArrayList
    Public m_blnGroups As Boolean
    Public blnIsTemplate As Boolean
    Public m_bOnHold As Boolean
    Public m_iRows As Integer
    Public m_sImportText As String
    Public m_sText As String
    
#End Region

#Region "Methods For Managing ValidFields Hashtable"
    ''' <summary>
    ''' Clears the table first, so calling this again after a language change rebuilds it in the new
    ''' language. Hashtable.Add throws if two localized names come out identical. Device ID is not
    ''' among the entries.
    ''' </summary>
    Public Sub FillValidFieldsHash()
        ValidFields.Clear()
        ValidFields.Add(Language.DISPLAYTEXT("First Name"), Language.DISPLAYTEXT("First Name"))
        ValidFields.Add(Language.DISPLAYTEXT("Last Name"), Language.DISPLAYTEXT("Last Name"))
        ValidFields.Add(Language.DISPLAYTEXT("Voting Weight"), Language.DISPLAYTEXT("Voting Weight"))
        ValidFields.Add(Language.DISPLAYTEXT("Address 1"), Language.DISPLAYTEXT("Address 1"))
        ValidFields.Add(Language.DISPLAYTEXT("Address 2"), Language.DISPLAYTEXT("Address 2"))
        ValidFields.Add(Language.DISPLAYTEXT("City"), Language.DISPLAYTEXT("City"))
        ValidFields.Add(Language.DISPLAYTEXT("State/Province"), Language.DISPLAYTEXT("State/Province"))
        ValidFields.Add(Language.DISPLAYTEXT("Zip/Postal Code"), Language.DISPLAYTEXT("Zip/Postal Code"))
        ValidFields.Add(Language.DISPLAYTEXT("Country"), Language.DISPLAYTEXT("Country"))
        ValidFields.Add(Language.DISPLAYTEXT("Phone"), Language.DISPLAYTEXT("Phone"))
        ValidFields.Add(Language.DISPLAYTEXT("Mobile"), Language.DISPLAYTEXT("Mobile"))
        ValidFields.Add(Language.DISPLAYTEXT("Fax"), Language.DISPLAYTEXT("Fax"))
        ValidFields.Add(Language.DISPLAYTEXT("Company"), Language.DISPLAYTEXT("Company"))
        ValidFields.Add(Language.DISPLAYTEXT("Title"), Language.DISPLAYTEXT("Title"))
        ValidFields.Add(Language.DISPLAYTEXT("Email"), Language.DISPLAYTEXT("Email"))
        ValidFields.Add(Language.DISPLAYTEXT("Department"), Language.DISPLAYTEXT("Department"))
        ValidFields.Add(Language.DISPLAYTEXT("Student ID"), Language.DISPLAYTEXT("Student ID"))
        ValidFields.Add(Language.DISPLAYTEXT("Initial Points"), Language.DISPLAYTEXT("Initial Points"))
        ValidFields.Add(Language.DISPLAYTEXT("User ID"), Language.DISPLAYTEXT("User ID"))

    End Sub
    ''' <summary>
    ''' Reverses the localization of a header: each case compares the value with the current
    ''' translation of a key and returns the English key. Cases are tested top to bottom, so the
    ''' first match wins. Unmatched text is returned with CR, CRLF and Chr(11) removed. For example,
    ''' a custom header "Team" followed by vbCr comes back as "Team".
    ''' </summary>
    Public Function getKeyFromValue(ByVal Value As String) As String
        Select Case Value
            Case Language.DISPLAYTEXT("Last Name").ToString
                Return "Last Name"
            Case Language.DISPLAYTEXT("First Name").ToString
                Return "First Name"
            Case Language.DISPLAYTEXT("Device ID").ToString
                Return "Device ID"
            Case Language.DISPLAYTEXT("Voting Weight").ToString
                Return "Voting Weight"
            Case Language.DISPLAYTEXT("Address 1").ToString
                Return "Address 1"
            Case Language.DISPLAYTEXT("Address 2").ToString
                Return "Address 2"
            Case Language.DISPLAYTEXT("City").ToString
                Return "City"
            Case Language.DISPLAYTEXT("State/Province").ToString
                Return "State/Province"
            Case Language.DISPLAYTEXT("Zip/Postal Code").ToString
                Return "Zip/Postal Code"
            Case Language.DISPLAYTEXT("Country").ToString
                Return "Country"
            Case Language.DISPLAYTEXT("Phone").ToString
                Return "Phone"
            Case Language.DISPLAYTEXT("Mobile").ToString
                Return "Mobile"
            Case Language.DISPLAYTEXT("Fax").ToString
                Return "Fax"
            Case Language.DISPLAYTEXT("Company").ToString
                Return "Company"
            Case Language.DISPLAYTEXT("Title").ToString
                Return "Title"
            Case Language.DISPLAYTEXT("Email").ToString
                Return "Email"
            Case Language.DISPLAYTEXT("Department").ToString
                Return "Department"
            Case Language.DISPLAYTEXT("Student ID").ToString
                Return "Student ID"
            Case Language.DISPLAYTEXT("Initial Points").ToString
                Return "Initial Points"
            Case Language.DISPLAYTEXT("User ID").ToString
                Return "User ID"
            Case Else
                Return Value.Replace(vbCr, "").Replace(vbCrLf, "").Replace(Chr(11), "")
        End Select
    End Function
    Public Function GetKeyFromValueShared(ByVal Key As String) As String
        ' Loads the language table on demand, so this entry point can be called before the
        ' language has been initialized.
        If Language.DISPLAYTEXT.Count <= 0 Then
            Language.InitLanguage()
        End If

        Return getKeyFromValue(Key)


    End Function
#End Region

#Region "Helper Functions"
    ''' <summary>
    ''' Rewrites a participant list file into the 2008 layout and saves it to newPath. If Path fails
    ''' to load, nothing is written. LOCATION and DEVICE # header items are removed, and the
    ''' remaining header items are counted. If a DEVICE ID header exists, participants only lose
    ''' their location, unitid and attendance attributes. Otherwise participants are numbered 1, 2,
    ''' 3 in document order and a Device ID field is inserted as the first header.
    ''' </summary>
    Public Sub ConvertPListTo2008Format(ByVal Path As String, ByVal newPath As String)

        Dim plistDoc As New XmlDocument
        Dim bDeviceID As Boolean
        Dim iCount As Integer
        Dim i As Integer
        Dim aLeaveAlone As New List(Of XmlElement)
        Dim aProcessed As New List(Of String)
        Try

            plistDoc.Load(Path)
        Catch
            plistDoc = Nothing
        End Try
        If Not plistDoc Is Nothing Then


            Dim plisteNode As XmlElement = plistDoc.SelectSingleNode("participantlist")
            Dim eNode As XmlElement
            ' The comparison is case-insensitive through ToUpper. Items to drop are collected
            ' first and removed after the loop, because removing children while enumerating them
            ' would disturb the enumeration.
            For Each eNode In plisteNode.SelectSingleNode("headeritems")
                If eNode.InnerText.ToUpper = "DEVICE ID" Then
                    iCount += 1
                    bDeviceID = True
                ElseIf eNode.InnerText.ToUpper = "LOCATION" OrElse eNode.InnerText.ToUpper = "DEVICE #" Then
                    aLeaveAlone.Add(eNode)
                Else
                    iCount += 1
                End If
            Next
            For i = 0 To aLeaveAlone.Count - 1

                plisteNode.SelectSingleNode("headeritems").RemoveChild(aLeaveAlone(i))
            Next
            plisteNode.SelectSingleNode("headeritems").Attributes("count").Value = iCount
            If bDeviceID Then
                Try
                    ' Each attribute removal has its own Try, so a failure on one attribute does
                    ' not skip the rest for that participant.
                    For Each eNode In plisteNode.SelectSingleNode("participants")
                        Try
                            eNode.RemoveAttribute("location")
                        Catch ex As Exception

                        End Try
                        Try
                            eNode.RemoveAttribute("unitid")
                        Catch ex As Exception

                        End Try
                        Try
                            eNode.RemoveAttribute("attendance")
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try
            Else
                Dim iIdCount As Integer = 1
                For Each eNode In plisteNode.SelectSingleNode("participants")
                    ' In this branch the id is a running position number, because the source list
                    ' had no device IDs to use.
                    eNode.SetAttribute("id", iIdCount)
                    eNode.RemoveAttribute("location")
                    eNode.RemoveAttribute("unitid")
                    eNode.RemoveAttribute("attendance")
                    iIdCount += 1
                Next
                Dim xNode As XmlElement = plistDoc.CreateElement("item")
                xNode.SetAttribute("type", "field")
                xNode.InnerText = "Device ID"
                plisteNode.SelectSingleNode("headeritems").Attributes("count").Value = CInt(plisteNode.SelectSingleNode("headeritems").Attributes("count").Value) + 1
                ' Places Device ID ahead of all other headers when there are any; an empty
                ' headeritems simply receives it as its only child.
                If plisteNode.SelectSingleNode("headeritems").HasChildNodes Then
                    plisteNode.SelectSingleNode("headeritems").InsertBefore(xNode, plisteNode.SelectSingleNode("headeritems").FirstChild)
                Else
                    plisteNode.SelectSingleNode("headeritems").AppendChild(xNode)
                End If
            End If

            ' The version stamp is set on the root before saving. The input file itself is left
            ' unchanged unless newPath equals Path.
            plisteNode.SetAttribute("plistversion", "2008")
            plistDoc.Save(newPath)

            eNode = Nothing
            plisteNode = Nothing
            plistDoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the text from the first character that is not "0". For example, "0042" gives "42".
    ''' An all-zero string such as "000" is returned unchanged, and an empty string returns empty.
    ''' </summary>
    Public Function LTrimZeros(ByVal CurString As String) As String
        For i As Integer = 0 To CurString.Length - 1
            If CurString.Substring(i, 1) <> "0" Then
                Return CurString.Substring(i)
            End If

        Next
        Return CurString
    End Function
    Public Function IsInvalidPlistName(ByVal name As String) As Boolean

        ' The name is matched case-insensitively against the localized Auto and Anon words. A
        ' match shows a message to the user before returning True.
        Select Case name.ToUpper
            Case Language.DISPLAYTEXT("Auto").ToString.ToUpper, _
                 Language.DISPLAYTEXT("Anon").ToString.ToUpper
                MsgBox(Language.DISPLAYTEXT("plwiz-InvalidName"), MsgBoxStyle.Information, "TurningPoint")
                Return True
        End Select
        Return False
    End Function

    'Converts the contents of a participant list to native XML format
    Public Function ConvertToXml(ByRef PLGridView As DataGridView, ByVal outfile As String) As Boolean
        Dim BlankRow As Boolean
        Dim bValid As Boolean
        Dim f, g, r As Integer
        Dim RowBlank As Boolean = False
        Dim CurElementName As String
        Dim CurElementTitle As String
        Dim xmlPinfo As XmlDocument
        Dim Fragment As XmlDocumentFragment
        Dim newNode As XmlElement
        Dim newPNode As XmlElement
        Dim newPData As XmlElement
        Dim strCurText As String = ""

        CurElementName = ""
        xmlPinfo = New XmlDocument
        Fragment = xmlPinfo.CreateDocumentFragment
        Dim bCustomOrGroup As Boolean
        ' The result is True unless an exception below is caught, in which case it is False and
        ' outfile may be missing or incomplete.
        ConvertToXml = True
        Try
            strCurText = ""
            ' iLastRealRow ends as the lowest row, scanning upward, that has a non-Nothing cell
            ' object. Rows below it are not written.
            Dim iLastRealRow As Integer = -1
            For f = PLGridView.Rows.Count - 1 To 0 Step -1
                For g = 0 To PLGridView.Columns.Count - 1
                    If Not PLGridView.Item(g, f) Is Nothing Then
                        iLastRealRow = f
                        Exit For
                    End If
                Next
                If iLastRealRow > 0 Then
                    Exit For
                End If
            Next
            If f = 0 Then
                iLastRealRow = PLGridView.Rows.Count - 1
            End If
            newNode = xmlPinfo.CreateElement("participantlist")
            newNode.SetAttribute("plistversion", "2008")
            xmlPinfo.AppendChild(newNode)
            newNode = xmlPinfo.CreateElement("headeritems")
            ' The count covers every grid column, including the Device ID column and checkbox
            ' group columns.
            newNode.SetAttribute("count", PLGridView.Columns.Count)

            Dim iDeviceIDCol As Integer = -1
            ' Header items are emitted in on-screen order rather than column-index order. For each
            ' display position g, the column whose DisplayIndex equals g is found. For example, a
            ' column at index 1 with DisplayIndex 0 is written first.
            For g = 0 To PLGridView.Columns.Count - 1
                For f = 0 To PLGridView.Columns.Count - 1
                    If PLGridView.Columns.Item(f).DisplayIndex = g Then
                        newPNode = xmlPinfo.CreateElement("item")
                        newPNode.InnerText = PLGridView.Columns(f).HeaderText
                        ' Checkbox columns become group items that keep their displayed header
                        ' text, with checked taken from m_aCheckedGroups. Other columns become
                        ' field items stored under their English key, so the file does not depend
                        ' on the UI language.
                        If PLGridView.Columns(f).CellType Is GetType(DataGridViewCheckBoxCell) Then
                            newPNode.SetAttribute("type", "group")
                            newPNode.SetAttribute("checked", m_aCheckedGroups.Contains(newPNode.InnerText.ToUpper).ToString)
                        Else
                            newPNode.InnerText = getKeyFromValue(PLGridView.Columns(f).HeaderText)
                            newPNode.SetAttribute("type", "field")
                        End If
                        newNode.AppendChild(newPNode)
                        ' Remembers the grid column index, not the display position, because rows
                        ' are read by column index below.
                        If PLGridView.Columns(f).HeaderText = Language.DISPLAYTEXT("Device ID") Then
                            iDeviceIDCol = f
                        End If
                        Exit For
                    End If
                Next
            Next
            Fragment.AppendChild(newNode)
            newNode = xmlPinfo.CreateElement("participants")
            newNode.SetAttribute("count", "0")

            For r = 0 To iLastRealRow
                BlankRow = True
                newPNode = xmlPinfo.CreateElement("participant")
                ' The device ID goes into the participant's id attribute, upper-cased, instead of
                ' a child element. A row holding only a device ID still counts as non-blank.
                If iDeviceIDCol > -1 Then
                    If Trim(PLGridView.Item(iDeviceIDCol, r).Value) <> "" Then
                        BlankRow = False
                        newPNode.SetAttribute("id", CStr(PLGridView.Item(iDeviceIDCol, r).Value.ToUpper))
                    Else
                        newPNode.SetAttribute("id", "")
                    End If
                End If

                For c As Integer = 0 To PLGridView.Columns.Count - 1
                    ' The Device ID column is skipped here because its value is already stored in
                    ' the id attribute.
                    If Not PLGridView.Item(c, r) Is Nothing And iDeviceIDCol <> c Then
                        CurElementTitle = Trim(PLGridView.Columns(c).HeaderText)
                        strCurText = Trim(PLGridView.Item(c, r).Value)
                        If Trim(strCurText) <> "" Then
                            BlankRow = False
                        End If
                        ' Maps a known localized header to its fixed element name; note that User
                        ' ID is written as userdata. Any header not listed falls through to the
                        ' custom or group handling.
                        Select Case CurElementTitle
                            Case Language.DISPLAYTEXT("First Name").ToString
                                CurElementName = "firstname"
                            Case Language.DISPLAYTEXT("Last Name").ToString
                                CurElementName = "lastname"
                            Case Language.DISPLAYTEXT("Voting Weight").ToString
                                CurElementName = "weight"
                            Case Language.DISPLAYTEXT("Address 1").ToString
                                CurElementName = "address1"
                            Case Language.DISPLAYTEXT("Address 2").ToString
                                CurElementName = "address2"
                            Case Language.DISPLAYTEXT("City").ToString
                                CurElementName = "city"
                            Case Language.DISPLAYTEXT("State/Province").ToString
                                CurElementName = "stateprovince"
                            Case Language.DISPLAYTEXT("Zip/Postal Code").ToString
                                CurElementName = "zippostalcode"
                            Case Language.DISPLAYTEXT("Country").ToString
                                CurElementName = "country"
                            Case Language.DISPLAYTEXT("Phone").ToString
                                CurElementName = "phone"
                            Case Language.DISPLAYTEXT("Mobile").ToString
                                CurElementName = "mobile"
                            Case Language.DISPLAYTEXT("Fax").ToString
                                CurElementName = "fax"
                            Case Language.DISPLAYTEXT("Company").ToString
                                CurElementName = "company"
                            Case Language.DISPLAYTEXT("Title").ToString
                                CurElementName = "title"
                            Case Language.DISPLAYTEXT("Email").ToString
                                CurElementName = "email"
                            Case Language.DISPLAYTEXT("Department").ToString
                                CurElementName = "department"
                            Case Language.DISPLAYTEXT("Student ID").ToString
                                CurElementName = "studentid"
                            Case Language.DISPLAYTEXT("User ID").ToString
                                CurElementName = "userdata"
                            Case Language.DISPLAYTEXT("Initial Points").ToString
                                CurElementName = "initialpoints"
                            Case Else
                                bCustomOrGroup = True
                        End Select
                        bValid = True
                        If Not bCustomOrGroup Then
                            newPData = xmlPinfo.CreateElement(CurElementName)
                        Else
                            ' The flag lives outside the loop, so it is reset here before the next
                            ' column.
                            bCustomOrGroup = False
                            ' Checkbox cells become group elements. A blank cell counts as False,
                            ' and true or false in any case is normalized. Any other text goes
                            ' through CBool, which accepts numeric strings and otherwise throws,
                            ' and that ends the whole conversion with False.
                            If PLGridView.Columns(c).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                newPData = xmlPinfo.CreateElement("group")
                                If strCurText Is Nothing OrElse Trim(strCurText) = "" Then
                                    strCurText = "False"
                                ElseIf strCurText.ToLower = "true" Then
                                    strCurText = "True"
                                ElseIf strCurText.ToLower = "false" Then
                                    strCurText = "False"

                                End If
                                ' bValid follows the checkbox value, so only checked groups are
                                ' appended to the participant. Unchecked groups are left out
                                ' rather than written as False.
                                bValid = CBool(strCurText)
                            Else
                                newPData = xmlPinfo.CreateElement("custom")
                            End If
                            ' Custom and group elements carry the original header text in name,
                            ' because their element name alone does not identify the column.
                            newPData.SetAttribute("name", CurElementTitle)
                        End If
                        ' Thousands separators are stripped from initial points, for example
                        ' "1,250" becomes "1250". Other values are written as trimmed.
                        newPData.InnerText = IIf(CurElementName = "initialpoints", strCurText.Replace(",", ""), strCurText)
                        If bValid Then
                            newPNode.AppendChild(newPData)
                        End If
                    End If
                Next c
                ' Rows with no text in any column and no device ID are dropped. For kept rows the
                ' count attribute goes up by one, for example from "2" to "3".
                If Not BlankRow Then
                    newNode.AppendChild(newPNode)
                    newNode.SetAttribute("count", CStr(Val(CDbl(newNode.GetAttribute("count")) + 1)))
                End If
            Next r
            Fragment.AppendChild(newNode)
            ' headeritems and participants are gathered in the fragment first, then attached under
            ' the root together, in that order.
            xmlPinfo.DocumentElement.AppendChild(Fragment)
            ' Any existing output is deleted before writing. The XmlTextWriter gets no encoding
            ' and no indentation.
            If File.Exists(outfile) Then
                File.Delete(outfile)
            End If
            Dim xmlWriter As New XmlTextWriter(outfile, Nothing)
            xmlWriter.Formatting = Formatting.None
            xmlPinfo.Save(xmlWriter)
            xmlWriter.WriteEndDocument()
            xmlWriter.Close()
            xmlWriter = Nothing

        Catch e As Exception
            ' Any exception during the build or the write lands here. outfile may then be missing
            ' or only partly written.
            ConvertToXml = False
        End Try
        xmlPinfo = Nothing
        Fragment = Nothing
        newNode = Nothing
        newPNode = Nothing
        newPData = Nothing
    End Function

#End Region

#Region "Text Import Subs"
    ''' <summary>
    ''' Lets the user pick a file and shows frmTxtImport modally with the file's text and path.
    ''' Workbooks are read through Excel: the used range of the first sheet is copied to the
    ''' clipboard and taken back as text. Any other file is read whole as text. Errors are reported
    ''' through TPMessageBox rather than thrown to the caller.
    ''' </summary>
    Public Sub Text2TPP(ByRef PLGridView As DataGridView)
        Dim truePath As String
        Dim ImpDlg As New OpenFileDialog
        Dim ExcelApp As Microsoft.Office.Interop.Excel.Application
        Dim ExcelSht As Microsoft.Office.Interop.Excel.Worksheet
        Dim Rng As Microsoft.Office.Interop.Excel.Range
        Dim FileReader As StreamReader
        Dim fileText As String = ""
        Try
            ImpDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            ImpDlg.Filter = Language.DISPLAYTEXT("DataMeth-ImportDlgFilter") & " (*.xls,*.xlsx,*.txt,*.csv)|*.xls;*.xlsx;*.txt;*.csv|" & _
                            Language.DISPLAYTEXT("DataMeth-ImpDlgFilterXLS") & " (*.xls)|*.xls|" & _
                            Language.DISPLAYTEXT("DataMeth-ImpDlgFilterXLS") & " (*.xlsx)|*.xlsx|" & _
                            Language.DISPLAYTEXT("DataMeth-ImpDlgFilterDel") & " (*.txt)|*.txt|" & _
                            Language.DISPLAYTEXT("DataMeth-ImpDlgFilterCSV") & " (*.csv)|*.csv|" & _
                            Language.DISPLAYTEXT("DataMeth-ImpDlgFilterAll") & " (*.*)|*.*"
            ImpDlg.FilterIndex = 0
            ImpDlg.RestoreDirectory = True
            ImpDlg.CheckFileExists = True
            If (ImpDlg.ShowDialog = DialogResult.OK) Then

                ' Only the last four characters of the file name decide the route: ".xls" or
                ' "xlsx" goes through Excel, and everything else is read as plain text.
                If ImpDlg.FileName.Substring(ImpDlg.FileName.Length - 4) = ".xls" Or ImpDlg.FileName.Substring(ImpDlg.FileName.Length - 4) = "xlsx" Then
                    truePath = ImpDlg.FileName
                    ExcelApp = New Microsoft.Office.Interop.Excel.ApplicationClass
                    Try
                    ExcelApp.Workbooks.Open(ImpDlg.FileName)
                    If ExcelApp.ActiveWorkbook.Sheets.Count > 0 Then
                        ExcelSht = ExcelApp.ActiveWorkbook.Sheets(1)
                        Rng = ExcelSht.UsedRange
                        Try
                            Rng.Select()
                            Rng.Copy()
                            ' If the copy or the clipboard read fails, fileText stays empty and
                            ' the import form still opens, with no text.
                            fileText = Clipboard.GetText
                        Catch ex As Exception

                        End Try

                        ' Replaces the copied range on the clipboard with an empty data object
                        ' once its text has been captured.
                        Clipboard.SetDataObject("")
                    End If
                    Finally
                        ' Excel is quit in Finally, so a failure while opening or copying does not
                        ' leave the Excel instance running.
                        ExcelApp.Quit()
                    End Try
                Else
                    truePath = ImpDlg.FileName
                    ' The reader is closed in the outer Finally, so it is released even if the
                    ' import form throws.
                    FileReader = New StreamReader(ImpDlg.OpenFile())
                    If Not FileReader Is Nothing Then
                        fileText = FileReader.ReadToEnd()
                    End If
                End If
                Dim f As New frmTxtImport(fileText, truePath)
                f.ShowDialog()
                f = Nothing
            End If
        Catch ex As Exception
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If FileReader IsNot Nothing Then
                FileReader.Close()
            End If
            FileReader = Nothing
            ExcelApp = Nothing
            ImpDlg = Nothing

        End Try


    End Sub

#End Region

    'loop through all controls on the form and handle any font formatting that
    'is unique to dutch, french portugese.  Any button at the top of
    'the form or directly within a panel gets 7 point font.
    Public Sub FormatFormButtons(ByRef tempForm As Form)
        If m_eLangSelection = LangSelection.Dutch Or m_eLangSelection = LangSelection.French Or m_eLangSelection = LangSelection.Portuguese Then
            ' Only top-level controls and the direct children of Panels are visited. GetType Is
            ' matches exact types, so subclasses of Panel or Button are not changed.
            For Each c As Control In tempForm.Controls
                If c.GetType Is GetType(Panel) Then
                    For Each d As Control In c.Controls
                        If d.GetType Is GetType(Button) Then
                            d.Font = New System.Drawing.Font("Tahoma", 7)
                        End If
                    Next
                ElseIf c.GetType Is GetType(Button) Then
                    c.Font = New System.Drawing.Font("Tahoma", 7)
                End If
            Next
        End If
    End Sub
    'show messagebox contercted to TP-specification
    Public Function TPMessageBox(ByVal text As String, Optional ByVal caption As String = "TurningPoint", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As System.Windows.Forms.DialogResult
        ' For right-to-left languages the box uses RTL reading order. The final False passed here
        ' means no Help button is shown.
        If m_bRightToLeft Then
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading, False)
        Else
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End If
    End Function
    ''' <summary>
    ''' Converts the window handle to IntPtr and returns the ID of the process that owns that
    ''' window.
    ''' </summary>
    Public Function ProcIDFromWnd(ByVal hwnd As Long) As Long
        Dim idProc As Integer

        ' Get PID for this HWnd
        GetWindowThreadProcessId(New IntPtr(hwnd), idProc)

        ' Return PID
        ProcIDFromWnd = idProc
    End Function
    ''' <summary>
    ''' Returns the first parentless top-level window owned by the process whose ID is hInstance.
    ''' The search starts from the window FindWindow returns for a null class and title, then
    ''' follows GetWindow with GW_HWNDNEXT. If no window matches, the loop ends at handle 0 and the
    ''' function returns its default value of 0.
    ''' </summary>
    Public Function GetWinHandle(ByVal hInstance As Long) As Long
        Dim hwndTmp As Long
        Dim Res As Long
        Dim tClass As String
        Dim tTitle As String

        tClass = vbNullString
        tTitle = vbNullString

        ' Get handle to the first top-level window
        hwndTmp = FindWindow(tClass, tTitle).ToInt64()
        Do While hwndTmp <> 0
            ' Make sure we have the parent window
            If GetParent(New IntPtr(hwndTmp)) = IntPtr.Zero Then
                ' Found a possible Match, get the Process ID
                If hInstance = ProcIDFromWnd(hwndTmp) Then
                    ' Return the Window Handle
                    GetWinHandle = hwndTmp
                    Exit Do
                End If
            End If
            ' Check the next window
            hwndTmp = GetWindow(New IntPtr(hwndTmp), GW_HWNDNEXT).ToInt64()
        Loop
    End Function

End Module
