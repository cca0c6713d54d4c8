' Keeps a table of interface text keyed by string, fills it from built-in English plus an optional
' XML override, writes it back out as XML, and mirrors Windows Forms layouts for right-to-left
' reading. SetEnglish fills DISPLAYTEXT. InitLanguage calls it first and then overlays text from
' Language.xml, taken from the current user's application data folder or, only when that file is
' absent, from the all-users one. CreateLanguageXML saves whatever the table holds at that moment,
' sorted by key. RTLAlignForm and RTLAlignContainer do nothing unless DataMethods.m_bRightToLeft
' is set, and they walk the control tree recursively from a form downward.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml

Friend Module Language

    Public Const TURNINGNAME As String = "TurningPoint"
    Public Const TTECHNAME As String = "AlvaTra"
    Public Const TTECHLLCNAME As String = "AlvaTra, LLC"
    ''' <summary>
    ''' Shared key-to-text table. SetEnglish fills it with Add, InitLanguage overlays it with
    ''' indexer assignment, and CreateLanguageXML reads every key. A key that was never added reads
    ''' back as Nothing from a Hashtable.
    ''' </summary>
    Public DISPLAYTEXT As New Hashtable
    ''' <summary>
    ''' Both folder paths are fixed when the module is first used. CreateLanguageXML writes into
    ''' APPDATA, so that folder is expected to exist by then. InitLanguage only reads from it when
    ''' the file is there.
    ''' </summary>
    Dim APPDATA As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    ''' <summary>
    ''' Read only by InitLanguage, and only when APPDATA holds no Language.xml.
    ''' </summary>
    Dim COMMONAPPDATA As String = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\TurningPoint"

    ''' <summary>
    ''' RotateFlip changes oSource itself, so the returned image is the same object the caller
    ''' passed, and the caller's image is mirrored too. Calling it twice on one image restores the
    ''' original orientation.
    ''' </summary>
    Public Function FlipImage(ByVal oSource As Image) As Image
        oSource.RotateFlip(RotateFlipType.RotateNoneFlipX)
        Return oSource
    End Function

    Sub RTLAlignForm(ByVal oForm As Form)
        ' The whole method does nothing when right-to-left is off. RightToLeftLayout takes effect
        ' only together with RightToLeft = Yes, so both are set. Top-level controls are not
        ' repositioned here, unlike the nested ones that RTLAlignContainer moves by hand.
        If DataMethods.m_bRightToLeft Then
            ' Layout is suspended so the many property changes across the tree are laid out once,
            ' at ResumeLayout below.
            oForm.SuspendLayout()
            oForm.RightToLeftLayout = True
            oForm.RightToLeft = RightToLeft.Yes
            For Each oControl As Control In oForm.Controls
                oControl.RightToLeft = RightToLeft.Yes

                ' Each top-level control becomes the container for its own subtree, so nesting of
                ' any depth is reached.
                Language.RTLAlignContainer(oControl)
            Next
            oForm.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors one container's children. Each child gets RightToLeft, has its Left/Right anchor
    ''' swapped and its horizontal position reflected inside the container, has its Left/Right dock
    ''' swapped, and then gets the same treatment for its own children. Running this twice over the
    ''' same tree puts positions, anchors and docks back where they were, so it should run once per
    ''' layout.
    ''' </summary>
    Sub RTLAlignContainer(ByVal oContainer As Control)
        If DataMethods.m_bRightToLeft Then

            ' ListView, TreeView and TabControl have a RightToLeftLayout property that plain
            ' Control lacks. The assignments below convert the Control to the specific type
            ' implicitly.
            If TypeOf (oContainer) Is ListView Then
                Dim oListView As ListView
                oListView = oContainer
                oListView.RightToLeftLayout = True
            ElseIf TypeOf (oContainer) Is TreeView Then
                Dim oTreeView As TreeView
                oTreeView = oContainer
                oTreeView.RightToLeftLayout = True
            ElseIf TypeOf (oContainer) Is TabControl Then
                Dim oTabControl As TabControl
                oTabControl = oContainer
                oTabControl.RightToLeftLayout = True
            End If

            ' Controls without children end the recursion here.
            If oContainer.HasChildren = False Then
                Exit Sub
            Else
                For Each oControl As Control In oContainer.Controls

                    oControl.RightToLeft = RightToLeft.Yes

                    ' Only the Left and Right bits are compared. A control with both Left and
                    ' Right bits takes neither branch and keeps stretching with its container.
                    If (oControl.Anchor And (AnchorStyles.Left Or AnchorStyles.Right)) = AnchorStyles.Left Then 'for the left anchor
                        If oControl.Anchor <> AnchorStyles.Bottom Then   'Ignore
                            ' Example: Top Or Left becomes Top Or Right. Any Top or Bottom bits
                            ' are kept as they were.
                            oControl.Anchor = (oControl.Anchor Or AnchorStyles.Right) And Not AnchorStyles.Left 'changes to right anchor 
                        End If
                    ElseIf (oControl.Anchor And (AnchorStyles.Left Or AnchorStyles.Right)) = AnchorStyles.Right Then 'for the right anchor
                        If oControl.Anchor <> AnchorStyles.Bottom Then   'Ignore
                            ' Example: Bottom Or Right becomes Bottom Or Left.
                            oControl.Anchor = (oControl.Anchor Or AnchorStyles.Left) And Not AnchorStyles.Right 'changes to left anchor 
                        End If
                    End If
                    ' Reflects the child across the container's width. With Width 400, Left 20 and
                    ' a child Width of 100, the new Left is 400 - 20 - 100 = 280, so the 20-pixel
                    ' gap moves to the right side. Applying it again gives 400 - 280 - 100 = 20.
                    oControl.Left = oContainer.Width - oControl.Left - oControl.Width

                    ' Only Left and Right docking swap. Top, Bottom, Fill and None stay as they
                    ' are.
                    If oControl.Dock = DockStyle.Left Then
                        oControl.Dock = DockStyle.Right
                    ElseIf oControl.Dock = DockStyle.Right Then
                        oControl.Dock = DockStyle.Left
                    End If
                    ' Depth-first: each child's children are mirrored relative to that child's own
                    ' width.
                    Language.RTLAlignContainer(oControl)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. SetEnglish first gives every key an English value, and then the file's
    ''' entries replace or add keys, so anything the file lacks stays English. Only one file is
    ''' read: the per-user one wins even if it fails to load.
    ''' </summary>
    Public Sub InitLanguage()
        Dim CustomDoc As New Xml.XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities named in the file.
        CustomDoc.XmlResolver = Nothing
        DISPLAYTEXT.Clear()  'remove any existing language info
        ' SetEnglish uses Hashtable.Add, which throws on a key already present, so it clears the
        ' table itself before adding.
        SetEnglish() 'set the default language to English

        If File.Exists(APPDATA & "\Language.xml") Then
            Try
                CustomDoc.Load(APPDATA & "\Language.xml")
                ' The Type attribute is compared upper-cased, so "Dutch-NL" and "dutch-nl" both
                ' match. A value outside the list leaves m_eLangSelection unchanged, but the text
                ' is still overlaid below.
                Select Case CustomDoc.DocumentElement.GetAttribute("Type").ToUpper
                    Case "ENGLISH-US"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.English
                        ' An English file returns here with the built-in text in place. None of
                        ' its entries are applied, though the selection is set.
                        Exit Sub
                    Case "DUTCH-NL"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Dutch
                    Case "FRENCH-EU"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.French
                    Case "JAPANESE-JP"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Japanese
                    Case "KOREAN-KR"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Korean
                    Case "PORTUGUESE-BR"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Portuguese
                    Case "SPANISH-ES"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Spanish
                    Case "CZECH-CZ"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Czech
                    Case "GERMAN-DE"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.German
                    Case "RUSSIAN-RU"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Russian
                    Case "ARABIC-SA"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Arabic
                End Select

                Dim child As Xml.XmlElement
                ' A missing partlist node throws here and nothing is overlaid. Children that are
                ' not elements, such as comments, are skipped.
                For Each node As Xml.XmlNode In CustomDoc.DocumentElement.SelectSingleNode("partlist").ChildNodes
                    child = TryCast(node, Xml.XmlElement)
                    ' Indexer assignment replaces an existing key or adds a new one, so a file can
                    ' also carry keys that SetEnglish does not define.
                    If child IsNot Nothing Then DISPLAYTEXT(child.GetAttribute("Key")) = child.InnerText
                Next
                ' Only its element children are walked. Only the FieldUserData entry is taken
                ' from this section. If the section is missing, the exception comes after partlist
                ' was already applied.
                For Each child In CustomDoc.DocumentElement.SelectSingleNode("turningpoint").SelectNodes("*")

                    ' The match is written under two keys so lookups by either name give the same
                    ' text. Exit For means only the first FieldUserData element counts.
                    If child.GetAttribute("Key") = "FieldUserData" Then
                        DISPLAYTEXT(child.GetAttribute("Key")) = child.InnerText
                        DISPLAYTEXT("User ID") = child.InnerText 'this key was changed for TP 3.0 so we will keep both for backwards compatability
                        Exit For
                    End If
                Next

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
            End Try
        ElseIf File.Exists(COMMONAPPDATA & "\Language.xml") Then
            Try
                ' The steps here are the same as in the per-user branch above, so any change to
                ' the parsing has to be made in both places.
                CustomDoc.Load(COMMONAPPDATA & "\Language.xml")
                Select Case CustomDoc.DocumentElement.GetAttribute("Type").ToUpper
                    Case "ENGLISH-US"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.English
                        ' As above, an English file returns with the built-in text.
                        Exit Sub
                    Case "DUTCH-NL"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Dutch
                    Case "FRENCH-EU"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.French
                    Case "JAPANESE-JP"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Japanese
                    Case "KOREAN-KR"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Korean
                    Case "PORTUGUESE-BR"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Portuguese
                    Case "SPANISH-ES"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Spanish
                    Case "CZECH-CZ"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Czech
                    Case "GERMAN-DE"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.German
                    Case "RUSSIAN-RU"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Russian
                    Case "ARABIC-SA"
                        DataMethods.m_eLangSelection = DataMethods.LangSelection.Arabic
                End Select

                Dim child As Xml.XmlElement
                ' The same overlay as in the per-user branch.
                For Each node As Xml.XmlNode In CustomDoc.DocumentElement.SelectSingleNode("partlist").ChildNodes
                    child = TryCast(node, Xml.XmlElement)
                    If child IsNot Nothing Then DISPLAYTEXT(child.GetAttribute("Key")) = child.InnerText
                Next
                For Each child In CustomDoc.DocumentElement.SelectSingleNode("turningpoint").SelectNodes("*")

                    ' The same rule as above: only the first FieldUserData element is used, and it
                    ' is copied to both keys.
                    If child.GetAttribute("Key") = "FieldUserData" Then
                        DISPLAYTEXT(child.GetAttribute("Key")) = child.InnerText
                        DISPLAYTEXT("User ID") = child.InnerText 'this key was changed for TP 3.0 so we will keep both for backwards compatability
                        Exit For
                    End If
                Next

            Catch ex As Exception
                ' Failure handling matches the per-user branch.
                Console.WriteLine(ex.ToString)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Clears the table and adds the built-in English text. Hashtable.Add throws on a duplicate
    ''' key, so each key here must be unique, or the method stops partway with the table half
    ''' filled. Some values, such as the InvalidGroup text, hold a {0} placeholder.
    ''' </summary>
    Public Sub SetEnglish()
        DISPLAYTEXT.Clear()
        'Data Methods translations
        DISPLAYTEXT.Add("DataMeth-ImportDlgFilter", "ImportFiles")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterXLS", "Excel Worksheet")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterDel", "Delimited Text File ")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterCSV", "CSV Text File ")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterAll", "All Files")
        DISPLAYTEXT.Add("Auto", "(Auto)")
        DISPLAYTEXT.Add("Anon", "(Anonymous)")
        'Participant List Wizard Tooltips
        DISPLAYTEXT.Add("plwiz-NameTooLong", "Your file name must be 50 characters or less.")
        DISPLAYTEXT.Add("plwiz-InvalidName", "The name you entered is an invalid participant list name.")
        DISPLAYTEXT.Add("plwiz-TTipEdu", "Typical educational use")
        DISPLAYTEXT.Add("plwiz-TTipCorp", "Typical corporate, tradeshow, or general purpose use")
        DISPLAYTEXT.Add("plwiz-TTipAll", "Create a list with all available fields")
        DISPLAYTEXT.Add("plwiz-TTipCustom", "Choose only the fields you want")
        DISPLAYTEXT.Add("plwiz-TTipChangeVal", "Click to change value")
        'Participant List Wizard translations
        DISPLAYTEXT.Add("plwiz-Auto", "Auto")
        DISPLAYTEXT.Add("plwiz-Edit", "Edit")
        DISPLAYTEXT.Add("plwiz-TTipEdit", "Click to edit Selected Fields list")
        DISPLAYTEXT.Add("plwiz-TTipAddFields", "Add the selected field(s) [Alt + Right Arrow]")
        DISPLAYTEXT.Add("plwiz-RemFields", "Remove the selected field(s) [Alt + Left Arrow]")
        DISPLAYTEXT.Add("plwiz-TTipMoveTop", "Move field to top [Alt + Page Up]")
        DISPLAYTEXT.Add("plwiz-TTipMoveUp", "Move field up one [Alt + Up Arrow]")
        DISPLAYTEXT.Add("plwiz-TTipMoveDown", "Move field down one [Alt + Down Arrow]")
        DISPLAYTEXT.Add("plwiz-TTipMoveBottom", "Move field to bottom [Alt + Page Down]")
        DISPLAYTEXT.Add("plwiz-UseGroup", "Use Group Names")
        DISPLAYTEXT.Add("plwiz-SelPartFields", "Please select your participant list fields")
        DISPLAYTEXT.Add("plwiz-AddCustom", "Add a custom field")
        DISPLAYTEXT.Add("plwiz-AvailFields", "Available Fields")
        DISPLAYTEXT.Add("plwiz-SelFields", "Selected Fields")
        DISPLAYTEXT.Add("plwiz-Delete", "Delete")
        DISPLAYTEXT.Add("plwiz-DeleteChkMsg", "Are you sure you want to delete the selected template?")
        DISPLAYTEXT.Add("plwiz-Remove", "Remove")
        DISPLAYTEXT.Add("plwiz-RemoveAll", "Remove All")
        DISPLAYTEXT.Add("plwiz-Template", "Template")
        DISPLAYTEXT.Add("plwiz-CustomTemp", "Custom Template")
        DISPLAYTEXT.Add("plwiz-AllTemp", "Available Fields Template")
        DISPLAYTEXT.Add("plwiz-CorpTemp", "Corporate Template")
        DISPLAYTEXT.Add("plwiz-EduTemp", "Education Template")
        DISPLAYTEXT.Add("plwiz-SelPartTemp", "Please select a Participant List Template")
        DISPLAYTEXT.Add("plwiz-MyCustomTemp", "My Custom Templates")
        DISPLAYTEXT.Add("plwiz-NameList", "Please name your participant list")
        DISPLAYTEXT.Add("plwiz-GrpInTeamComp", "Check the groups that you wish to be included in team competition.")
        DISPLAYTEXT.Add("plwiz-CreateGrp", "Create a new group")
        DISPLAYTEXT.Add("plwiz-IncludeGroups", "You may optionally include Groups within your Participant List.  Participants may be assigned to these groups for purposes of tracking demographics and/or team competition.")
        DISPLAYTEXT.Add("plwiz-AddGroups", "Add Groups to your Participant List")
        DISPLAYTEXT.Add("plwiz-Group", "Group")
        DISPLAYTEXT.Add("plwiz-InclGroups", "Included Groups")
        ' Doubled quotes inside a string literal give one literal quote, so the text shows Finish
        ' in quote marks.
        DISPLAYTEXT.Add("plwiz-ClickFinish", "Click ""Finish"" to generate your Participant List and launch the Participant Information Dialog.  From this dialog you can add, edit, import, or export participant information and assign participants to groups.")
        DISPLAYTEXT.Add("plwiz-AddPartInfo", "Add Participant Information")
        DISPLAYTEXT.Add("plwiz-PLSummary", "Participant List Summary")
        DISPLAYTEXT.Add("plwiz-NumGroups", "Number of Groups:")
        DISPLAYTEXT.Add("plwiz-NumFields", "Number of Fields:")
        DISPLAYTEXT.Add("plwiz-NumParts", "Number of Participants:")
        DISPLAYTEXT.Add("plwiz-PLName", "Name:")
        DISPLAYTEXT.Add("plwiz-WaitLoad", "Please wait while loading...")
        DISPLAYTEXT.Add("plwiz-TPDash", "TurningPoint - ")
        DISPLAYTEXT.Add("plwiz-PListWiz", "Participant List Wizard")
        'Participant List Wizard Message Boxes
        DISPLAYTEXT.Add("plwiz-MsgInvalidChars", "A filename cannot contain any of the following characters:")
        DISPLAYTEXT.Add("plwiz-MsgEnterPLName", "You must enter a name for you Participant List before continuing.")
        DISPLAYTEXT.Add("plwiz-MsgEntCustTempName", "Please enter a name for your custom template.")
        DISPLAYTEXT.Add("plwiz-MsgMustHaveField1", "The selected Fields box must include at least one field.")
        DISPLAYTEXT.Add("plwiz-MsgMustHaveField2", "Please add a field to continue.")
        DISPLAYTEXT.Add("plwiz-MsgCurTempMod", "The current template has been modified.  Would you like to save these changes as a custom template?")
        DISPLAYTEXT.Add("plwiz-EntCustomTempName", "Please enter a name for your custom template.")
        DISPLAYTEXT.Add("plwiz-NewTemp", "New Template")
        DISPLAYTEXT.Add("plwiz-NewList", "New List")
        DISPLAYTEXT.Add("plwiz-CreateNewTemp", "(Create a new template)")
        DISPLAYTEXT.Add("plwiz-MsgGrpExists1", "There is already a group named")
        DISPLAYTEXT.Add("plwiz-MsgGrpExists2", "Please modify your group name to be unique.")
        DISPLAYTEXT.Add("plwiz-MsgFieldUsed", "is already used by TurningPoint.  Please modify your field name.")
        DISPLAYTEXT.Add("plwiz-MsgFieldExists1", "There is already a field named")
        DISPLAYTEXT.Add("plwiz-MsgFieldExists2", "Please modify your field name to be unique.")
        DISPLAYTEXT.Add("plwiz-MsgGrpUsed", "is already used by TurningPoint.  Please modify your group name.")
        'Field Names
        DISPLAYTEXT.Add("FieldLName", "Last Name")
        DISPLAYTEXT.Add("FieldFName", "First Name")
        DISPLAYTEXT.Add("FieldDevID", "Device ID")
        DISPLAYTEXT.Add("FieldVote", "Voting Weight")
        DISPLAYTEXT.Add("FieldAdd1", "Address 1")
        DISPLAYTEXT.Add("FieldAdd2", "Address 2")
        DISPLAYTEXT.Add("FieldCity", "City")
        DISPLAYTEXT.Add("FieldState", "State/Province")
        DISPLAYTEXT.Add("FieldPostal", "Zip/Postal Code")
        DISPLAYTEXT.Add("FieldFax", "Fax")
        DISPLAYTEXT.Add("FieldDept", "Department")
        DISPLAYTEXT.Add("FieldEmail", "Email")
        DISPLAYTEXT.Add("FieldMobile", "Mobile")
        DISPLAYTEXT.Add("FieldCountry", "Country")
        DISPLAYTEXT.Add("FieldCompany", "Company")
        DISPLAYTEXT.Add("FieldTitle", "Title")
        DISPLAYTEXT.Add("FieldPhone", "Phone")
        DISPLAYTEXT.Add("FieldStudID", "Student ID")
        DISPLAYTEXT.Add("FieldInitPts", "Intial Points")
        ' Default for FieldUserData. InitLanguage may replace it, and it then writes the same text
        ' to the "User ID" key below.
        DISPLAYTEXT.Add("FieldUserData", "User ID")
        'Text File Import Dialog Translations
        DISPLAYTEXT.Add("txtimport-ExcelImp", "Excel File Import")
        DISPLAYTEXT.Add("txtimport-TxtImp", "Text File Import")
        DISPLAYTEXT.Add("txtimport-MsgReadErr1", "Could not read text properly.  Please try to open file in a text editor like Notepad to ensure")
        DISPLAYTEXT.Add("txtimport-MsgReadErr2", "the file is properly formatted and not corrupt. Resave the file in your text editor and try to import again.")
        DISPLAYTEXT.Add("txtimport-TabDel", "Tab Delimited")
        DISPLAYTEXT.Add("txtimport-CommaDel", "Comma Delimited")
        DISPLAYTEXT.Add("txtimport-Options", "Options")
        DISPLAYTEXT.Add("txtimport-StartCol", "Starting Column")
        DISPLAYTEXT.Add("txtimport-StartRow", "Starting Row")
        DISPLAYTEXT.Add("txtimport-TxtQual", "Text qualifier")
        DISPLAYTEXT.Add("txtimport-None", "(none)")
        DISPLAYTEXT.Add("txtimport-Other", "Other")
        DISPLAYTEXT.Add("txtimport-Import", "Import")
        DISPLAYTEXT.Add("txtimport-ImportWarn", "Importing data will overwrite all of the data currently in the grid. Do you want to proceed?")

        ' Printing Keys
        DISPLAYTEXT.Add("PrintList", "Print Participant List")

        'Participant Info Dialog translations
        DISPLAYTEXT.Add("InfoDlg-InvalidListMsg", "The selected participant list is invalid." & vbCrLf & vbCrLf & "You may select a new list or close the Edit Participant List form.")
        DISPLAYTEXT.Add("InfoDlg-InvalidListTitle", "Invalid Participant List")
        DISPLAYTEXT.Add("InfoDlg-Sort", "Sort Column")
        DISPLAYTEXT.Add("InfoDlg-RemovePart", "Remove Participant(s)")
        DISPLAYTEXT.Add("InfoDlg-AddPart", "Add Participant")
        DISPLAYTEXT.Add("InfoDlg-DevIDRemoveMsg", "The ""Device ID"" field may not be removed.")
        DISPLAYTEXT.Add("InfoDlg-DevIDRenameMsg", "The ""Device ID"" field may not be renamed.")
        DISPLAYTEXT.Add("InfoDlg-DevIDMsgTitle", "Edit Not Permitted")
        DISPLAYTEXT.Add("InfoDlg-ChangeExtensionMsgTitle", "File Extension Changed")
        DISPLAYTEXT.Add("InfoDlg-ChangeExtensionMsg", "Your participant list file extension has been changed to "".tpl"" to assure compatibility with TurningPoint 2008 and other future software releases. This is now the default file extension for participant lists.")

        DISPLAYTEXT.Add("InfoDlg-ChkMode", "Check to rearrange column order (editing functionality will be limited)")
        ' The vbCrLf pieces split the hover tip into three lines.
        DISPLAYTEXT.Add("InfoDlg-ChkModeHoverTip", "Checking this box will allow the columns to be reordered. The editing functionality will be limited while this box is checked. " & vbCrLf & "To rearrange the columns, simply click in the column header and drag the column to the desired position." & vbCrLf & "Uncheck the box to restore editing functionality.")
        DISPLAYTEXT.Add("InfoDlg-TTipLastRow", "Pressing the Enter button while in the last row will add a new row to the list.")
        DISPLAYTEXT.Add("InfoDlg-Cut", "Cut")
        DISPLAYTEXT.Add("InfoDlg-Copy", "Copy")
        DISPLAYTEXT.Add("InfoDlg-Paste", "Paste")
        DISPLAYTEXT.Add("InfoDlg-ClearContents", "Clear")
        DISPLAYTEXT.Add("InfoDlg-AddFieldOrGrp", "Add Field/Group")
        DISPLAYTEXT.Add("InfoDlg-RenameField", "Rename Field/Group")
        DISPLAYTEXT.Add("InfoDlg-RemoveField", "Remove Field/Group")
        DISPLAYTEXT.Add("InfoDlg-IncludeTeam", "Include in Team Competition")
        DISPLAYTEXT.Add("InfoDlg-btnFind", "Find")
        DISPLAYTEXT.Add("InfoDlg-InvalidPtsTitle", "Invalid Point Total")
        DISPLAYTEXT.Add("InfoDlg-InvalidPtsMsg", "The specified point value is invalid. Please enter a point value between -10000 and 10000.")
        'Find Dialog translations
        DISPLAYTEXT.Add("frmFind-FindNext", "Find Next")
        DISPLAYTEXT.Add("frmFind-Replace", "Replace")
        DISPLAYTEXT.Add("frmFind-ReplaceAll", "Replace All")
        DISPLAYTEXT.Add("frmFind-lblReplace", "Replace with:")
        DISPLAYTEXT.Add("frmFind-lblFind", "Find what:")

        'Participant Info - cell menu
        DISPLAYTEXT.Add("InfoDlg-FreezeCol", "Freeze Column(s)")
        DISPLAYTEXT.Add("InfoDlg-File", "File")
        DISPLAYTEXT.Add("InfoDlg-Open", "Open")
        DISPLAYTEXT.Add("InfoDlg-Save", "Save")
        DISPLAYTEXT.Add("InfoDlg-SaveAs", "Save As...")
        DISPLAYTEXT.Add("InfoDlg-Exit", "Exit")
        DISPLAYTEXT.Add("InfoDlg-Edit", "Edit")
        DISPLAYTEXT.Add("InfoDlg-SelectAll", "Select All")
        DISPLAYTEXT.Add("InfoDlg-Import", "Import")
        DISPLAYTEXT.Add("InfoDlg-XlDel", "Excel/Delimited Text File")
        DISPLAYTEXT.Add("InfoDlg-TTipOpenList", "Please select a Participant List you would like to edit by clicking the File menu and click Open.")
        DISPLAYTEXT.Add("InfoDlg-PartInfo", "Participant Information")
        DISPLAYTEXT.Add("InfoDlg-UnFreezeCol", "Unfreeze Column(s)")
        DISPLAYTEXT.Add("InfoDlg-OpenDlgFilter1", "2008 Participant List")
        DISPLAYTEXT.Add("InfoDlg-OpenDlgFilter2", "All Files")
        DISPLAYTEXT.Add("InfoDlg-Saved", "Participant Information has been saved.")
        DISPLAYTEXT.Add("InfoDlg-MsgSaveChanges", "Would you like to save your changes?")
        DISPLAYTEXT.Add("InfoDlg-InputField", "Please enter the name of the Field/Group.")
        DISPLAYTEXT.Add("InfoDlg-DupsFound1", "Duplicate device IDs have been found in your list. Please make sure each participant's Device ID is unique.")
        DISPLAYTEXT.Add("InfoDlg-DupsFound2", "The duplicates have been highlighted in yellow.")
        DISPLAYTEXT.Add("InfoDlg-InvalWeight2", "The invalid weights have been highlighted in yellow.")
        DISPLAYTEXT.Add("InfoDlg-TTipSelAll", "Selects all cells for editing.")
        DISPLAYTEXT.Add("InfoDlg-TTipLocation1", "This is the assigned device location. This will contain the COM port number, USB number, vPad port, or Auto.")
        DISPLAYTEXT.Add("InfoDlg-TTipLocation2", "If set to Auto TurningPoint will automatically assign locations from the Response Device Wizard configuration.")
        DISPLAYTEXT.Add("InfoDlg-TTipSaveClose", "Saves Changes and Closes.")
        DISPLAYTEXT.Add("InfoDlg-RenameSelTooManyColMsg", "You may rename only one field at a time. Please deselect any additional fields.")
        DISPLAYTEXT.Add("InfoDlg-RenameSelZeroColMsg", "You must select at least one field to rename.")
        DISPLAYTEXT.Add("InfoDlg-RenameSelTooManyColMsgTitle", "Too Many Fields Selected")
        DISPLAYTEXT.Add("InfoDlg-RenameSelZeroColMsgTitle", "Please Select A Field To Rename")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelTooManyColMsg", "You may Remove only one field at a time. Please deselect any additional fields.")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelZeroColMsg", "You must select at least one field to Remove.")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelTooManyColMsgTitle", "Too Many Fields Selected")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelZeroColMsgTitle", "Please Select A Field To Remove")
        DISPLAYTEXT.Add("InfoDlg-AddField", "Add Field")
        DISPLAYTEXT.Add("InfoDlg-AddGrp", "Add Group")
        DISPLAYTEXT.Add("InfoDlg-NoCellsSelectedMsg", "There are no cells currently selected. Please select a cell or cells to paste to.")
        DISPLAYTEXT.Add("InfoDlg-NoCellsSelectedMsgTitle", "Please Select Cell(s)")
        'Participant Info - Validation Boxes
        DISPLAYTEXT.Add("InvalidGroup", """{0}"" may not be used as a group name.")

        'for version 2.2 support
        DISPLAYTEXT.Add("Last Name", "Last Name")
        ' In this block each key is its own English text, so a lookup by a field's English name
        ' returns that name unless a Language.xml overrides it.
        DISPLAYTEXT.Add("First Name", "First Name")
        DISPLAYTEXT.Add("Device ID", "Device ID")
        DISPLAYTEXT.Add("Voting Weight", "Voting Weight")
        DISPLAYTEXT.Add("Address 1", "Address 1")
        DISPLAYTEXT.Add("Address 2", "Address 2")
        DISPLAYTEXT.Add("City", "City")
        DISPLAYTEXT.Add("State/Province", "State/Province")
        DISPLAYTEXT.Add("Zip/Postal Code", "Zip/Postal Code")
        DISPLAYTEXT.Add("Country", "Country")
        DISPLAYTEXT.Add("Phone", "Phone")
        DISPLAYTEXT.Add("Mobile", "Mobile")
        DISPLAYTEXT.Add("Fax", "Fax")
        DISPLAYTEXT.Add("Company", "Company")
        DISPLAYTEXT.Add("Title", "Title")
        DISPLAYTEXT.Add("Email", "Email")
        DISPLAYTEXT.Add("Department", "Department")
        DISPLAYTEXT.Add("Student ID", "Student ID")
        DISPLAYTEXT.Add("Initial Points", "Initial Points")
        ' InitLanguage also writes this key whenever a file supplies FieldUserData.
        DISPLAYTEXT.Add("User ID", "User ID")
        DISPLAYTEXT.Add("Cancel", "Cancel")
        DISPLAYTEXT.Add("Back", "Back")
        DISPLAYTEXT.Add("Next", "Next")
        DISPLAYTEXT.Add("Finish", "Finish")
        DISPLAYTEXT.Add("Done", "Done")
        DISPLAYTEXT.Add("Add", "Add")
        DISPLAYTEXT.Add("OK", "OK")

        'for version 3.0 support
        DISPLAYTEXT.Add("ImpTxt", "Import Text File")
        ' "PrintedOn:" keeps its colon in the key itself, so lookups must include it.
        DISPLAYTEXT.Add("SelectFieldsPrint", "Select fields to print")
        DISPLAYTEXT.Add("Print", "Print")
        DISPLAYTEXT.Add("ChkAll", "Check All")
        DISPLAYTEXT.Add("Preview", "Preview")
        DISPLAYTEXT.Add("Close", "Close")
        DISPLAYTEXT.Add("Landscape", "Landscape")
        DISPLAYTEXT.Add("Portrait", "Portrait")
        DISPLAYTEXT.Add("Orientation", "Orientation:")
        DISPLAYTEXT.Add("PrintedOn:", "Printed on:")
        DISPLAYTEXT.Add("NoPrinters", "There are no printers installed on this machine. A printer must be installed before you may continue.")

    End Sub

    ''' <summary>
    ''' Writes the current table to TP-Language.xml in the per-user folder, in the shape
    ''' InitLanguage reads: a root with a Type attribute holding a partlist of String elements, each
    ''' with a Key attribute and the text as content. InitLanguage looks for Language.xml, not this
    ''' name. An existing file keeps its root, its Type and its other sections; only partlist is
    ''' rebuilt.
    ''' </summary>
    Public Sub CreateLanguageXML()
        Dim listofkeys As ICollection = DISPLAYTEXT.Keys
        Dim objkey As Object
        Dim langWriter As XmlTextWriter = Nothing
        Dim xmldoc As New XmlDocument()
        xmldoc.XmlResolver = Nothing
        Dim tmpElement As XmlElement
        ' A new file gets Type English-US whatever language is loaded. If InitLanguage read it
        ' back, that Type would end the load before any text is overlaid.
        If File.Exists(APPDATA & "\TP-Language.xml") Then
            xmldoc.Load(APPDATA & "\TP-Language.xml")
            ' SelectSingleNode returns an XmlNode that is narrowed to XmlElement implicitly. When
            ' the file has no partlist, an empty one is appended to the root.
            tmpElement = xmldoc.DocumentElement.SelectSingleNode("partlist")
            If tmpElement Is Nothing Then
                tmpElement = xmldoc.CreateElement("partlist")
                xmldoc.DocumentElement.AppendChild(tmpElement)
            End If
        Else
            xmldoc = New XmlDocument
            ' PreserveWhitespace is set only on a newly built document, not on one loaded from
            ' disk.
            xmldoc.PreserveWhitespace = True
            Dim langroot As XmlElement = xmldoc.CreateElement("Language")
            langroot.SetAttribute("Type", "English-US")
            xmldoc.AppendChild(langroot)
            tmpElement = xmldoc.CreateElement("partlist")
            langroot.AppendChild(tmpElement)
        End If
        ' The new String elements gather in a fragment. Appending the fragment later moves all of
        ' them into partlist in one step.
        Dim x As XmlDocumentFragment = xmldoc.CreateDocumentFragment
        Dim child As XmlElement
        Dim str_key As String
        Dim arr As New ArrayList
        For Each objkey In listofkeys
            arr.Add(objkey.ToString)
        Next
        ' Hashtable key order is not defined, so the keys are copied out and sorted to give the
        ' same element order on each run.
        arr.Sort()
        For Each str_key In arr
            child = xmldoc.CreateElement("String")
            child.SetAttribute("Key", str_key)
            ' The Object value from the table is converted to a string implicitly.
            child.InnerText = DISPLAYTEXT(str_key)
            x.AppendChild(child)
        Next
        If tmpElement.HasChildNodes Then
            ' RemoveAll on an element drops its attributes as well as its children, so partlist is
            ' empty before the new entries go in.
            tmpElement.RemoveAll()
        End If
        tmpElement.AppendChild(x)
        ' The file is created or overwritten, encoded as UTF-8 and indented with spaces.
        langWriter = New XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)
        langWriter.Formatting = Xml.Formatting.Indented
        langWriter.IndentChar = " "c
        ' The whole document goes through the writer. Close then flushes it and releases the file.
        xmldoc.Save(langWriter)
        langWriter.WriteEndDocument()
        langWriter.Flush()
        langWriter.Close()
        xmldoc = Nothing
        x = Nothing
        tmpElement = Nothing
        child = Nothing
        listofkeys = Nothing
        objkey = Nothing
    End Sub
End Module
