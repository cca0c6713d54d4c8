' Holds the application's display strings in the shared DISPLAYTEXT hashtable, keyed by control
' name or message id, and applies them and right-to-left layout to Windows Forms controls.
' InitLanguage must run first. It refills the table with the English defaults from SetEnglish,
' picks the per-user or machine-wide data folder, and overlays strings from a Language.xml file
' found there. It also sets frmMain.m_eLangSelection from the file's Type attribute. SetCtlTexts
' and SetMenuTexts then copy table entries onto controls and menu items by name, while
' RTLAlignForm and RTLAlignContainer mirror layouts when frmMain.m_bRightToLeft is set.
' CreateLanguageXML writes the current table back out as sorted key/text pairs, and TPMessageBox
' shows dialogs with right-to-left reading when needed.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Collections
Imports System.Xml

Public Module Language

    ' common product names
    Public Const TURNINGNAME As String = "DraleZa"
    ''' <summary>
    ''' TURNING is used in SetEnglish as both a key and its value, so that entry's key follows this
    ''' constant.
    ''' </summary>
    Public Const TURNING As String = "Turning"
    Public Const TTECHNAME As String = "AlvaTra"
    Public Const TTECHLLCNAME As String = "AlvaTra, LLC"
    ''' <summary>
    ''' TESTPNAME and TPAWNAME are matched against the install folder path in InitLanguage to choose
    ''' which data subfolder is used.
    ''' </summary>
    Public Const TESTPNAME As String = "TestingPoint"
    Public Const TPAWNAME As String = "DraleZa AnyWhere"
    Public Const WCTNAME As String = "WebCT"

    'variable containing the text display language
    Public DISPLAYTEXT As New Hashtable

    'APPDATA variable which will allow access to the users roaming data
    Private APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    ''' <summary>
    ''' APPDATA and COMMONAPPDATA start on the default subfolder under the per-user roaming and the
    ''' all-users application data folders. InitLanguage reassigns both, and CreateLanguageXML
    ''' writes under APPDATA.
    ''' </summary>
    Private COMMONAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"

    ''' <summary>
    ''' Turns on mirrored layout for a whole form when frmMain.m_bRightToLeft is set, and otherwise
    ''' does nothing. Layout is suspended so the many Anchor, Dock and Left changes made through
    ''' RTLAlignContainer are laid out once at ResumeLayout rather than after each change. The
    ''' form's own RightToLeftLayout mirrors its direct children, so only their descendants are
    ''' moved by hand.
    ''' </summary>
    Public Sub RTLAlignForm(ByVal oForm As Form)
        Dim oControl As Control

        If frmMain.m_bRightToLeft Then
            ' Right aligns combo box text as well.
            oForm.SuspendLayout()
            oForm.RightToLeftLayout = True
            oForm.RightToLeft = RightToLeft.Yes

            ' Each top-level control is switched to right-to-left and then handed to
            ' RTLAlignContainer, which mirrors that control's own children.
            For Each oControl In oForm.Controls
                ' A failure on one control is swallowed so the remaining controls are still
                ' processed. DoEvents only lets pending window messages run before the loop
                ' continues.
                Try
                    oControl.RightToLeft = RightToLeft.Yes
                    RTLAlignContainer(oControl)
                Catch ex As Exception
                    Application.DoEvents()
                End Try
            Next
            oForm.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Recursively mirrors one control's subtree. List views, tree views and tab controls get
    ''' RightToLeftLayout, which flips their own drawing. Every child then gets RightToLeft, has its
    ''' anchor and dock swapped side for side, is moved to the mirrored horizontal position, and is
    ''' recursed into. Positions are mirrored against oContainer.Width, so the container needs its
    ''' final width first. Running this twice on the same tree flips everything back.
    ''' </summary>
    Public Sub RTLAlignContainer(ByVal oContainer As Control)
        Dim oControl As Control

        ' The flag is rechecked at each level, so any control may be passed in and nothing changes
        ' in left-to-right mode.
        If frmMain.m_bRightToLeft Then
            ' handle the orientation for list view by inverting icons and right aligning text
            If TypeOf oContainer Is ListView Then
                Dim oListView As ListView = CType(oContainer, ListView)
                ' RightToLeftLayout mirrors the control's own drawing, including its icons, on top
                ' of the right-to-left text set on it by the caller's loop.
                oListView.RightToLeftLayout = True
            ElseIf TypeOf oContainer Is TreeView Then
                Dim oTreeView As TreeView = CType(oContainer, TreeView)
                oTreeView.RightToLeftLayout = True
            ElseIf TypeOf oContainer Is TabControl Then
                Dim oTabControl As TabControl = CType(oContainer, TabControl)
                oTabControl.RightToLeftLayout = True
            End If

            If oContainer.HasChildren Then
                For Each oControl In oContainer.Controls
                    oControl.RightToLeft = RightToLeft.Yes

                    ' reallign left aligned controls to the right aligned
                    If (oControl.Anchor And AnchorStyles.Left) = AnchorStyles.Left Then
                        If Not oControl.Anchor = AnchorStyles.None AndAlso (oControl.Anchor And AnchorStyles.Right) <> AnchorStyles.Right Then
                            oControl.Anchor = (oControl.Anchor Or AnchorStyles.Right) And (Not AnchorStyles.Left)
                        End If
                    Else
                        ' Here Left is not set. Any anchor other than None gains Left and loses
                        ' Right, so Top|Right becomes Top|Left, and a plain Top or Bottom anchor
                        ' also picks up Left. Anchor None stays as it is.
                        If Not oControl.Anchor = AnchorStyles.None Then
                            oControl.Anchor = (oControl.Anchor Or AnchorStyles.Left) And (Not AnchorStyles.Right)
                        End If
                    End If
                    ' The new Left is the container width minus the old Left minus the control
                    ' width. In a 300-pixel-wide container, a 100-pixel control at Left 20 moves
                    ' to Left 180, so its right edge sits 20 pixels from the container's right
                    ' edge.
                    oControl.Left = oContainer.Width - oControl.Left - oControl.Width
                    ' Left and Right docking swap. Top, Bottom, Fill and None are unaffected.
                    If oControl.Dock = DockStyle.Left Then
                        oControl.Dock = DockStyle.Right
                    ElseIf oControl.Dock = DockStyle.Right Then
                        oControl.Dock = DockStyle.Left
                    End If
                    ' Recursing into each child mirrors nested panels and group boxes too. A
                    ' control without children just fails the HasChildren check and returns.
                    RTLAlignContainer(oControl)
                Next
            End If
        End If
    End Sub

    'procedure to initialize the display language
    Public Sub InitLanguage()
        ' Rebuilds DISPLAYTEXT for the current run. English defaults always go in first, so any
        ' key a language file omits keeps its English text and lookups by known keys still
        ' succeed. Only one file is read: the per-user one if it exists, otherwise the
        ' machine-wide one. If neither exists, the table stays English and m_eLangSelection is not
        ' changed here.
        Dim langVar As New XmlDocument
        ' With no resolver, the loaded document does not fetch external DTDs or entities that the
        ' file references.
        langVar.XmlResolver = Nothing
        Dim langXML As XmlElement
        ' SetEnglish repeats this clear, and it must start from an empty table because
        ' Hashtable.Add throws on a key that is already present.
        DISPLAYTEXT.Clear()

        ' Set the defaulf language to english by adding the strings the code to the hashtable.
        SetEnglish()

        ' The data subfolder is chosen on each call. A caller flag, or an install path containing
        ' TESTPNAME or TPAWNAME, selects that name's folder, and anything else selects the default
        ' one. These assignments overwrite the field initializers, so CreateLanguageXML writes
        ' into whichever folder the last InitLanguage picked.
        If bFromTestingPoint Or My.Application.Info.DirectoryPath.Contains(TESTPNAME) Then
            APPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TestingPoint"
            COMMONAPPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\TestingPoint"
        ElseIf bFromTPAnywhere Or My.Application.Info.DirectoryPath.Contains(TPAWNAME) Then
            APPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa AnyWhere"
            COMMONAPPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa AnyWhere"
        Else
            APPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
            COMMONAPPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"
        End If
        ' A per-user Language.xml wins over the machine-wide copy. The ElseIf below is tried only
        ' when this file does not exist.
        If System.IO.File.Exists(APPDATA & "\Language.xml") Then
            Try
                langVar.Load(APPDATA & "\Language.xml")
                langXML = langVar.SelectSingleNode("Language")
                ' Type is read from the root element, whatever that element is called, and
                ' uppercased, so matching ignores case. A root carrying Type "English-US", as
                ' CreateLanguageXML writes it, becomes "ENGLISH-US". A missing Type attribute
                ' matches none of the names.
                Dim sLanguageName As String = langVar.DocumentElement.GetAttribute("Type").ToUpper
                ' English returns at once, before any strings are read. The text in an
                ' English-typed file is ignored and the SetEnglish defaults stand.
                If sLanguageName = "ENGLISH-US" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.English
                    Exit Sub
                ElseIf sLanguageName = "DUTCH-NL" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Dutch
                ElseIf sLanguageName = "FRENCH-EU" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.French
                ElseIf sLanguageName = "JAPANESE-JP" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Japanese
                ElseIf sLanguageName = "KOREAN-KR" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Korean
                ElseIf sLanguageName = "PORTUGUESE-BR" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Portuguese
                ElseIf sLanguageName = "SPANISH-ES" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Spanish
                ElseIf sLanguageName = "CZECH-CZ" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Czech
                ElseIf sLanguageName = "GERMAN-DE" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.German
                ElseIf sLanguageName = "RUSSIAN-RU" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Russian
                ElseIf sLanguageName = "ARABIC-SA" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Arabic
                ElseIf sLanguageName = "HUNGARIAN-HU" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Hungarian
                ElseIf sLanguageName = "ITALIAN-IT" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Italian
                ElseIf sLanguageName = "SWEDISH-SE" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Swedish
                ElseIf sLanguageName = "DANISH-DK" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Danish
                End If

                'Get the strings from the xml file and add it to the hashtable.
                langXML = Nothing
                ' Only element children of reports are read, so comments there are skipped. A
                ' missing reports element throws here, because SelectSingleNode returns Nothing,
                ' and the catch below discards the whole file.
                For Each langXML In langVar.DocumentElement.SelectSingleNode("reports").SelectNodes("*")
                    ' Assigning through Item adds or overwrites. File entries replace English ones
                    ' with the same Key, new keys are added, and a key repeated in the file ends
                    ' with its last value. A Type that matched none of the names leaves
                    ' m_eLangSelection as it was, but its strings are still loaded.
                    DISPLAYTEXT.Item(CStr(langXML.GetAttribute("Key"))) = langXML.InnerText
                Next

            Catch ex As Exception
                'set the language back to english.
                Console.WriteLine(ex.ToString)
                ' SetEnglish wipes any strings already copied from the file, and the selection
                ' returns to English with them.
                SetEnglish()
                frmMain.m_eLangSelection = frmMain.LangSelection.English
            End Try

        ElseIf IO.File.Exists(COMMONAPPDATA & "\Language.xml") Then
            ' Parses the machine-wide file exactly as the per-user branch does; this branch is
            ' reached only when no per-user file exists.
            Try
                langVar.Load(COMMONAPPDATA & "\Language.xml")
                langXML = langVar.SelectSingleNode("Language")
                Dim sLanguageName As String = langVar.DocumentElement.GetAttribute("Type").ToUpper
                If sLanguageName = "ENGLISH-US" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.English
                    Exit Sub
                ElseIf sLanguageName = "DUTCH-NL" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Dutch
                ElseIf sLanguageName = "FRENCH-EU" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.French
                ElseIf sLanguageName = "JAPANESE-JP" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Japanese
                ElseIf sLanguageName = "KOREAN-KR" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Korean
                ElseIf sLanguageName = "PORTUGUESE-BR" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Portuguese
                ElseIf sLanguageName = "SPANISH-ES" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Spanish
                ElseIf sLanguageName = "CZECH-CZ" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Czech
                ElseIf sLanguageName = "GERMAN-DE" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.German
                ElseIf sLanguageName = "RUSSIAN-RU" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Russian
                ElseIf sLanguageName = "ARABIC-SA" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Arabic
                ElseIf sLanguageName = "HUNGARIAN-HU" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Hungarian
                ElseIf sLanguageName = "ITALIAN-IT" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Italian
                ElseIf sLanguageName = "SWEDISH-SE" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Swedish
                ElseIf sLanguageName = "DANISH-DK" Then
                    frmMain.m_eLangSelection = frmMain.LangSelection.Danish
                End If

                'Get the strings from the xml file and add it to the hashtable.
                langXML = Nothing
                For Each langXML In langVar.DocumentElement.SelectSingleNode("reports").SelectNodes("*")
                    DISPLAYTEXT.Item(CStr(langXML.GetAttribute("Key"))) = langXML.InnerText
                Next

            Catch ex As Exception
                'set the language back to english.
                Console.WriteLine(ex.ToString)
                ' As with the per-user file, the text and the selection return to English.
                SetEnglish()
                frmMain.m_eLangSelection = frmMain.LangSelection.English
            End Try
        End If
    End Sub
    ' This function sets all the values to English.
    Public Sub SetEnglish()
        ' Refills the table with the built-in English strings. The clear is required because every
        ' entry below uses Add, which throws on an existing key, so a call on a filled table would
        ' otherwise fail at the first entry. InitLanguage's catch blocks rely on this to discard a
        ' partly loaded file.
        DISPLAYTEXT.Clear()

        'English DISPLAYTEXT Entries
        DISPLAYTEXT.Add("PercentWagered", "Percent Wagered")
        DISPLAYTEXT.Add("ImportPlist", "Import a Participant List")
        DISPLAYTEXT.Add("ALL", "ALL")
        DISPLAYTEXT.Add("Matching", "(matching)")
        DISPLAYTEXT.Add("WebCTid", "WebCT ID")
        DISPLAYTEXT.Add("WCTPersID", "WCT Person ID")
        DISPLAYTEXT.Add("CurSessTPZ", "Current Session.tpz")
        DISPLAYTEXT.Add("Ques", "Question")
        DISPLAYTEXT.Add("Ques+", "Questions")
        DISPLAYTEXT.Add("Ans+", "Answers")
        DISPLAYTEXT.Add("SessName", "Session Name")
        DISPLAYTEXT.Add("Created", "Created")
        DISPLAYTEXT.Add("Essay", "(essay)")
        DISPLAYTEXT.Add("Moment", "(moment to moment)")
        DISPLAYTEXT.Add("FillBlank", "(fill in the blank)")
        DISPLAYTEXT.Add("Wager", "(wager)")
        DISPLAYTEXT.Add("MultChoice", "(multiple choice)")
        DISPLAYTEXT.Add("KeyWds", "Keywords")
        DISPLAYTEXT.Add("RespOther", "Response Other")
        DISPLAYTEXT.Add("PRank", "(priority ranking)")
        DISPLAYTEXT.Add("Tot", "Total")
        DISPLAYTEXT.Add("Tots", "Totals")
        DISPLAYTEXT.Add("Page", "Page &P of &N")
        DISPLAYTEXT.Add("TurnRepType", "Report Type")
        DISPLAYTEXT.Add("Bund", "Bundle")
        DISPLAYTEXT.Add("Dev#", "Device #")
        DISPLAYTEXT.Add("Loc", "Location")
        DISPLAYTEXT.Add("TotPts", "Total Points")
        DISPLAYTEXT.Add("Tot%Cor", "Total % Correct")
        DISPLAYTEXT.Add("0%", "0%")
        DISPLAYTEXT.Add("100%", "100%")
        DISPLAYTEXT.Add("VoteWeight", "Voting Weight")
        DISPLAYTEXT.Add("Resp", "Response")
        DISPLAYTEXT.Add("Resps", "Responses")
        DISPLAYTEXT.Add("Times", "Time (in seconds)")
        DISPLAYTEXT.Add("TotRespTime", "Total Response Time")
        DISPLAYTEXT.Add("Perc", "percent")
        DISPLAYTEXT.Add("Cnt", "count")
        DISPLAYTEXT.Add("VoteWt", "Voting Weight")
        DISPLAYTEXT.Add("NoStds", "No Standards found in selected session.")
        DISPLAYTEXT.Add("NoGrps", "No Groups found in selected session.")
        DISPLAYTEXT.Add("NoRespInPart", "No responses found for the included Participant List.")
        ' Unlike the other entries, this key is the TURNING constant rather than a literal.
        DISPLAYTEXT.Add(TURNING, TURNING)
        DISPLAYTEXT.Add("Part", "Participant")
        DISPLAYTEXT.Add("ResByQues", "Results by Question")
        DISPLAYTEXT.Add("ResByPart", "Results by Participant")
        ' Entries such as Label10, BtnGenReport and chkAutosize are keyed by designer control
        ' names, which is how SetCtlTexts finds them. Renaming such a control breaks its lookup
        ' unless its key is renamed here too.
        DISPLAYTEXT.Add("Label10", "Please select the report(s) to generate")
        DISPLAYTEXT.Add("BtnGenReport", "Generate Report")
        DISPLAYTEXT.Add("chkExcludeTeamDetail", "Exclude response detail from the Team Scoring reports")
        DISPLAYTEXT.Add("ChkPrintPageBreaks", "Include Page Breaks (in all that apply)")
        DISPLAYTEXT.Add("chkAnsLetters", "Change numeric responses to alphabetic responses (1 = A, 2 = B, etc)")
        DISPLAYTEXT.Add("chkExcludeQues", "Exclude question detail")
        DISPLAYTEXT.Add("chkAutosize", "Display entire question")
        DISPLAYTEXT.Add("btnCancel", "Cancel")
        DISPLAYTEXT.Add("Exit", "Exit")
        ' These two copy the Exit entry, so they must come after it. They hold the English string
        ' taken at this point and do not change if a language file later replaces only Exit.
        DISPLAYTEXT.Add("btnExit2", DISPLAYTEXT.Item("Exit"))
        DISPLAYTEXT.Add("btnExit3", DISPLAYTEXT.Item("Exit"))
        DISPLAYTEXT.Add("btnBack", "Back")
        DISPLAYTEXT.Add("btnNext", "Next")
        DISPLAYTEXT.Add("btnFinish", "Finish")
        DISPLAYTEXT.Add("lblCurSess", "Selected session: ")
        DISPLAYTEXT.Add("lblDesc", "Report Description")
        DISPLAYTEXT.Add("lblRepTitle", "Report Category Specific Options")
        DISPLAYTEXT.Add("RepOpts", "Categories in italics have options")
        ' ColumnHeader keys are matched in SetCtlTexts against each ListView column's Tag, not its
        ' Name.
        DISPLAYTEXT.Add("ColumnHeader10", "Report Name")
        DISPLAYTEXT.Add("ColumnHeader11", "Description")
        DISPLAYTEXT.Add("lblSelectSess", "Please select your session")
        DISPLAYTEXT.Add("chkUseCurSession", "Use Current Session")
        DISPLAYTEXT.Add("optSessions", "My Session Files")
        DISPLAYTEXT.Add("optBackup", "My Backup Session Files")
        DISPLAYTEXT.Add("tabSessions", "Sessions")
        DISPLAYTEXT.Add("tabReports", "Reports")
        DISPLAYTEXT.Add("lblPercentiles", "Separate desired percentiles with semicolons")
        DISPLAYTEXT.Add("ColumnHeader1", "Name")
        DISPLAYTEXT.Add("ColumnHeader2", "Date")
        DISPLAYTEXT.Add("SessViewF5Key", "Press F5 to refresh the sessions list")
        DISPLAYTEXT.Add("RadioButton1", "Complete Merge")
        DISPLAYTEXT.Add("RadioButton2", "Only Merge Session Results")
        DISPLAYTEXT.Add("BtnExtractSessionXML", "Extract Session XML File")
        DISPLAYTEXT.Add("BtnExportSessionData", "Export Session Data")
        DISPLAYTEXT.Add("BtnExtractPPP", "Extract PowerPoint Presentation")
        DISPLAYTEXT.Add("BtnMerge", "Merge")
        DISPLAYTEXT.Add("BtnClearBkUpSession", "Clear Backup Session(s)")
        DISPLAYTEXT.Add("btnExtractPartList", "Extract Participant List")
        DISPLAYTEXT.Add("ChkIncludePPT", "Include PowerPoint Presentations (This could increase the size of the merged session dramatically)")
        DISPLAYTEXT.Add("MsgNoSessionText", "The session could not be found")
        DISPLAYTEXT.Add("ColumnHeader3", "Name")
        DISPLAYTEXT.Add("ColumnHeader4", "Date")
        DISPLAYTEXT.Add("DelSessNoSess", "You have not selected any sessions to be deleted")
        DISPLAYTEXT.Add("DelSessRUSure", "Are you sure you want to delete the selected session(s)")
        ' The doubled quotes put a literal quotation mark on each side of all in the displayed
        ' text.
        DISPLAYTEXT.Add("BtnClearBkUpSessionTTip", "Click to Delete ""all"" Backup Session Files")
        DISPLAYTEXT.Add("optSessionsTTip", "Click to show My Session Files")
        DISPLAYTEXT.Add("optBackupTTip", "Click to show My Backup Session Files")
        DISPLAYTEXT.Add("CurSess", "Current Session")
        DISPLAYTEXT.Add("ChgStepSelSess", "You must first select a session file before continuing.")
        DISPLAYTEXT.Add("ChgStepNoData", "The session you have selected contains no data.")
        DISPLAYTEXT.Add("LoadTPSess2", "Load Turning session(s)")
        DISPLAYTEXT.Add("LoadTPSessTPSess2", "Turning Session")
        DISPLAYTEXT.Add("CpySessCpyOf", "Copy of")
        DISPLAYTEXT.Add("GenRepCanc", "Cancel")
        DISPLAYTEXT.Add("GenRep", "Generate Report")
        ' Keys may contain spaces and slashes. Hashtable lookups here are case-sensitive, so a
        ' language file must repeat each Key text exactly.
        DISPLAYTEXT.Add("Device ID", "Device ID")
        DISPLAYTEXT.Add("First Name", "First Name")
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
        DISPLAYTEXT.Add("Voting Weight", "Voting Weight")
        DISPLAYTEXT.Add("Last Name", "Last Name")
        DISPLAYTEXT.Add("Initial Points", "Initial Points")
        DISPLAYTEXT.Add("User ID", "User ID")
        DISPLAYTEXT.Add("BtnClrBkUpPermanent", "Are you sure you wish to permanently remove all the backed up sessions from this computer?")
        ' vbCrLf splits the message across three lines in the dialog.
        DISPLAYTEXT.Add("Backup2006Msg", "Your session has been converted into the Turning 2008 file format." & vbCrLf & _
                        "A backup of the previous version has been stored in the Backup folder" & vbCrLf & _
                        "within your Turning Sessions folder.")
        DISPLAYTEXT.Add("Backup2006Title", "Turning Session Converted")
        DISPLAYTEXT.Add("ResByQuesDesc", "Aggregate report displaying results on a per question basis")
        DISPLAYTEXT.Add("ResByQuesChart", "Graphical Results by Question")
        DISPLAYTEXT.Add("ResByQuesChartDesc", "Aggregate report displaying results with charts on a per question basis")
        DISPLAYTEXT.Add("RankSum", "Ranking Summary")
        DISPLAYTEXT.Add("RankSumDesc2", "Graphically reflects session data collected from slides generated by the Turning Ranking Wizard")
        DISPLAYTEXT.Add("M2MRes", "Moment to Moment Results")
        DISPLAYTEXT.Add("M2MResDesc", "Graphically displays moment-to-moment slide results")
        DISPLAYTEXT.Add("DemoComp", "Demographic Comparison")
        DISPLAYTEXT.Add("DemoCompDesc", "Displays demographically categorized response data on a per question basis")
        DISPLAYTEXT.Add("GraphComp", "Graphical Comparison")
        DISPLAYTEXT.Add("GraphCompDesc", "Displays demographically categorized response data with charts on a per question basis")
        DISPLAYTEXT.Add("PartList", "Participant List")
        DISPLAYTEXT.Add("PartListEDesc", "Displays the session's included participant list in Microsoft Excel")
        DISPLAYTEXT.Add("PartRes", "Participant Results")
        DISPLAYTEXT.Add("PartResDesc", "Displays ungraded responses by participant on a per question basis")
        DISPLAYTEXT.Add("ResByPartDet", "Results by Participant (Answer Detail)")
        DISPLAYTEXT.Add("ResByPartDetDesc", "Each participant's results are summarized through graded responses and an overall correct/incorrect percentage - questions and answer choices are displayed in full detail")
        DISPLAYTEXT.Add("GradedPartResCorInc", "Graded Participant Results (Correct/Incorrect)")
        DISPLAYTEXT.Add("GradedPartResCorIncDesc", "Displays graded responses by participant on a per question basis with an overall correct/incorrect percentage per participant")
        DISPLAYTEXT.Add("GradedPartResPtVals", "Graded Participant Results (Point Values)")
        DISPLAYTEXT.Add("GradedPartResPtValsDesc", "Displays graded responses by participant on a per question basis with an overall point accumulation per participant")
        DISPLAYTEXT.Add("RespDataExp", "Response Data Export")
        DISPLAYTEXT.Add("RespDataExpDesc", "Each participant's ungraded responses are displayed")
        DISPLAYTEXT.Add("ResByPartDesc", "Each participant's results are summarized through graded responses and an overall correct/incorrect percentage - questions are listed with their correct answers")
        DISPLAYTEXT.Add("OutlineDesc", "Displays an outline of the slide content")
        DISPLAYTEXT.Add("PartQuesComm", "Participant Questions/Comments")
        DISPLAYTEXT.Add("PartQuesCommDesc", "Displays questions and comments submitted by participants")
        DISPLAYTEXT.Add("ResByGrp", "Results by Group")
        DISPLAYTEXT.Add("ResByGrpDesc", "Displays groups' correct percentage on a per question basis")
        DISPLAYTEXT.Add("OverallStds", "Overall Standards")
        DISPLAYTEXT.Add("OverallStdsDesc", "Aggregate report displaying an overall correct percentage for each standard and the aggregate results of each question assigned the standard")
        DISPLAYTEXT.Add("IndivStds", "Individual Standards")
        DISPLAYTEXT.Add("IndivStdsDesc", "Displays each participant with an overall correct percentage per standard")
        DISPLAYTEXT.Add("GrpStds", "Group Standards")
        DISPLAYTEXT.Add("GrpStdsDesc", "Displays a correct percentage for each group on a per standard basis")
        DISPLAYTEXT.Add("IndivScoring", "Individual Scoring")
        DISPLAYTEXT.Add("IndivScoringDesc", "Each participant's results are summarized through graded responses on a per question basis and a correct percentage comparison to the entire participant pool")
        DISPLAYTEXT.Add("ResByPartRespDet", "Results by Participant (Response Detail)")
        DISPLAYTEXT.Add("ResByPartRespDetDesc", "Each participant's results are summarized through graded responses and an overall correct percentage and point accumulation - questions and responses are displayed in full detail")
        DISPLAYTEXT.Add("Attendance", "Attendance")
        DISPLAYTEXT.Add("AttendanceDesc", "Displays the attendance of the participants in the session's participant list.")
        DISPLAYTEXT.Add("ScoringDist", "Scoring Distribution")
        DISPLAYTEXT.Add("ScoringDistDesc", "Aggregate report displaying total correct responses to total questions and a count of participants achieving these ratios - questions are broken down to display a count of responses per answer")
        DISPLAYTEXT.Add("TeamScoringPts", "Team Scoring")
        DISPLAYTEXT.Add("TeamScoringPtsDesc", "Displays a count of responses per answer as well as each team's point total for each question -  an overall point accumulation is displayed per team")
        DISPLAYTEXT.Add("GradedPartResRatio", "Graded Participant Results (Ratio)")
        DISPLAYTEXT.Add("GradedPartResRatioDesc", "Displays graded responses by participant on a per question basis with an overall correct responses to total questions ratio per participant")
        DISPLAYTEXT.Add("Stats", "Statistics")
        DISPLAYTEXT.Add("StatsDesc", "Displays overall correct percentage per participant versus the mean, median and mode")
        DISPLAYTEXT.Add("PercentilesPerc", "Percentiles (Correct/Incorrect Percentage)")
        DISPLAYTEXT.Add("PercentileDesc", "Displays user-specified percentiles and the participants that fall under them based on overall correct/incorrect percentage")
        DISPLAYTEXT.Add("PercentilesPts", "Percentiles (Points)")
        DISPLAYTEXT.Add("PercentilePtsDesc", "Displays user-specified percentiles and the participants that fall under them based on accumulated points")
        DISPLAYTEXT.Add("ResByPartScoreDet", "Results by Participant (Score Detail)")
        DISPLAYTEXT.Add("ResByPartScoreDesc", "Displays the participants and their scores in both points and correct/incorrect percentage")
        DISPLAYTEXT.Add("CompLinks", "Comparative Links")
        DISPLAYTEXT.Add("CompLinksDesc", "Displays a slide-to-slide comparison to reflect the corresponding comparative links slide in DraleZa.")
        DISPLAYTEXT.Add("IndexesRep", "Discrimination/Difficulty Indexes")
        DISPLAYTEXT.Add("IndexesRepDesc", "Displays the discrimination and difficulty indexes on a per question basis.")
        DISPLAYTEXT.Add("CompLinksTitle", "Turning Comparative Links")
        DISPLAYTEXT.Add("CompLinksName", "Comparative Links")
        DISPLAYTEXT.Add("NoCompLinkInfo", "No comparative links found in the session.")
        DISPLAYTEXT.Add("FirstSlide", "First Slide")
        DISPLAYTEXT.Add("SecondSlide", "Second Slide")
        DISPLAYTEXT.Add("PartQCName", "Participant Qs and Cs")
        DISPLAYTEXT.Add("PartQCTitle", "Turning Participant Questions/Comments")
        DISPLAYTEXT.Add("PartQCNameDev#", "Name/Device #")
        DISPLAYTEXT.Add("PartQCQuesCom", "Questions/Comments")
        DISPLAYTEXT.Add("PartQCPres", "Presenter Says")
        DISPLAYTEXT.Add("PartQCTurn", "Turning Says")
        DISPLAYTEXT.Add("PartQCSez", "Says")
        DISPLAYTEXT.Add("PartQCNotFound", "No Questions/Comments found in selected session.")
        DISPLAYTEXT.Add("PartQCPartQuesCom", "Participant Questions/Comments")
        DISPLAYTEXT.Add("TabName", "Demographic Comparison")
        DISPLAYTEXT.Add("TabTitle", "Turning Demographic Comparison")
        DISPLAYTEXT.Add("TabNoDemo", "No Demographic questions found in selected session.")
        DISPLAYTEXT.Add("TabChartName", "Graphical Comparison")
        DISPLAYTEXT.Add("TabChartTitle", "Turning Graphical Comparison")
        DISPLAYTEXT.Add("PListName", "Participant List")
        DISPLAYTEXT.Add("PListTitle", "Turning Participant List")
        DISPLAYTEXT.Add("PListNoPart", "There was no participant list found in the current session.")
        DISPLAYTEXT.Add("PResName", "Participant Results")
        DISPLAYTEXT.Add("PResTitle", "Turning Participant Results")
        DISPLAYTEXT.Add("PResCI", "Part Results (C & I)")
        DISPLAYTEXT.Add("PResPts", "Part Results (Points)")
        DISPLAYTEXT.Add("PResRatio", "Part Results (Ratio)")
        DISPLAYTEXT.Add("PResGradedTitle", "Turning Graded Participant Results")
        DISPLAYTEXT.Add("PResNoResp", "No responses found for the included Participant List.")
        DISPLAYTEXT.Add("PResNoPart", "There was no participant list found in the current session.")
        DISPLAYTEXT.Add("ResPartTitle", "Turning Results by Participant")
        DISPLAYTEXT.Add("ResQuesTitle", "Turning Results by Question")
        DISPLAYTEXT.Add("ResQuesMatched", "Matched")
        DISPLAYTEXT.Add("ResQuesMatches", "Matches")
        DISPLAYTEXT.Add("RespDataNoData", "No data was found to export.")
        DISPLAYTEXT.Add("RespDataName", "Response Data Export")
        DISPLAYTEXT.Add("RespDataTitle", "Turning Response Data Export")
        DISPLAYTEXT.Add("ResQuesChartName", "Graphical Results by Question")
        DISPLAYTEXT.Add("ResQuesChartTitle", "Turning Graphical Results by Question")
        DISPLAYTEXT.Add("M2MName", "Moment to Moment Results")
        DISPLAYTEXT.Add("M2MTitle", "Turning Moment to Moment Results")
        DISPLAYTEXT.Add("M2MNoData", "No Moment to Moment data found in selected session.")
        DISPLAYTEXT.Add("M2MMin", "minute")
        DISPLAYTEXT.Add("M2MMins", "minutes")
        DISPLAYTEXT.Add("M2MAnd", "and")
        DISPLAYTEXT.Add("M2MSec", "second")
        DISPLAYTEXT.Add("M2MSecs", "seconds")
        DISPLAYTEXT.Add("RankName", "Ranking Summary")
        DISPLAYTEXT.Add("RankTitle", "Turning Ranking Summary")
        DISPLAYTEXT.Add("RankCrit", "Criterion")
        DISPLAYTEXT.Add("RankXCrit", "X criterion")
        DISPLAYTEXT.Add("RankYCrit", "Y criterion")
        DISPLAYTEXT.Add("RankZCrit", "Z criterion")
        DISPLAYTEXT.Add("RankAxMax", "Axis Max")
        DISPLAYTEXT.Add("RankListItems", "List Items")
        DISPLAYTEXT.Add("RankVals", "Values")
        DISPLAYTEXT.Add("RankX", "X")
        DISPLAYTEXT.Add("RankY", "Y")
        DISPLAYTEXT.Add("RankZ", "Z")
        DISPLAYTEXT.Add("RankBubbSz", "Bubble Size =")
        DISPLAYTEXT.Add("RankNoRank", "No Ranking Data found in selected session.")
        DISPLAYTEXT.Add("MkBundName", "Bundled Report")
        DISPLAYTEXT.Add("OAllName", "Overall Standards")
        DISPLAYTEXT.Add("OAllTitle", "Turning Overall Standards")
        DISPLAYTEXT.Add("IndStdsName", "Individual Standards")
        DISPLAYTEXT.Add("IndStdsTitle", "Turning Individual Standards")
        DISPLAYTEXT.Add("IndStdPart", "Participant")
        DISPLAYTEXT.Add("GrpStdsName", "Group Standards")
        DISPLAYTEXT.Add("GrpStdsTitle", "Turning Group Standards")
        DISPLAYTEXT.Add("GrpStdsNoGrpsOrStds", "No Standards or Groups found in selected session.")
        DISPLAYTEXT.Add("ResGrpName", "Results by Group")
        DISPLAYTEXT.Add("ResGrpTitle", "Turning Results by Group")
        DISPLAYTEXT.Add("SelfAssName", "Individual Scoring")
        DISPLAYTEXT.Add("SelfAssTitle", "Turning Individual Scoring")
        DISPLAYTEXT.Add("SelfAssNumOf", "Number of")
        DISPLAYTEXT.Add("SelfAssAvg%Cor", "Average Percent Correct")
        DISPLAYTEXT.Add("SelfAssUr%", "Your Percent")
        DISPLAYTEXT.Add("SelfAssAbovBel", "Above/Below")
        DISPLAYTEXT.Add("SelfAssAllParts", "All Participants")
        DISPLAYTEXT.Add("SelfAssScore", "Score")
        DISPLAYTEXT.Add("SelfAssClAvg", "Class Average")
        DISPLAYTEXT.Add("SelfAssUr", "Your")
        DISPLAYTEXT.Add("SelfAssCor", "Correct")
        DISPLAYTEXT.Add("SelfAssOrder", "Order")
        DISPLAYTEXT.Add("SelfAss%Aud", "% Audience")
        DISPLAYTEXT.Add("SelfAssNum", "Number")
        DISPLAYTEXT.Add("SelfAssAns", "Answer")
        DISPLAYTEXT.Add("SelfAssAns+", "Answer(s)")
        DISPLAYTEXT.Add("ResByPartDetName", "Results by Part(Answer Detail)")
        DISPLAYTEXT.Add("ResByPartDetTitle", "Turning Results by Participant (Answer Detail)")
        DISPLAYTEXT.Add("RespByPartAns", "Answers")
        DISPLAYTEXT.Add("RespByPartNoKeys", "No keywords were set.")
        DISPLAYTEXT.Add("ResByPartScoreOnlyName", "Results by Part(Score Detail)")
        DISPLAYTEXT.Add("ResByPartScoreOnlyTitle", "Turning Results by Participant (Score Detail)")
        DISPLAYTEXT.Add("ResByPartResDetName", "Results by Part(Resp Detail)")
        DISPLAYTEXT.Add("ResByPartResDetTitle", "Turning Results by Participant (Response Detail)")
        DISPLAYTEXT.Add("RespByPartResNoKeys", "No keywords were set.")
        DISPLAYTEXT.Add("RespByPartResInc", "Incorrect")
        DISPLAYTEXT.Add("RespByPartResNoVal", "No Value")
        DISPLAYTEXT.Add("RespByPartResCor%", "Correct %")
        DISPLAYTEXT.Add("RespByPartResTotPts", "Total Point Value")
        DISPLAYTEXT.Add("ResByPartCorrectOrder", "Correct Order:")
        DISPLAYTEXT.Add("AttColHead", "Attended")
        DISPLAYTEXT.Add("AttTitle", "Turning Attendance Report")
        DISPLAYTEXT.Add("ScoreDistTitle", "Turning Scoring Distribution Report")
        DISPLAYTEXT.Add("ScoreDistName", "Scoring Distribution")
        DISPLAYTEXT.Add("ScoreDistScoreRatios", "Score ratios for assessment (correct answers to questions)")
        DISPLAYTEXT.Add("ScoreDistNumParts", "Number of participants achieving score ratio")
        DISPLAYTEXT.Add("ScoreDistTotParts", "Total Participants:")
        DISPLAYTEXT.Add("ScoreDistQuesData", "Question Performance Data")
        DISPLAYTEXT.Add("ScoreDistAnsVal", "Answer Value")
        DISPLAYTEXT.Add("ScoreDistAnsChoice", "Answer Choice")
        DISPLAYTEXT.Add("ScoreDistNumResps", "Number of Responses")
        DISPLAYTEXT.Add("ScoreDistScoreDist", "Scoring Distribution")
        DISPLAYTEXT.Add("ScoreDistOutOf", "out of")
        DISPLAYTEXT.Add("TeamScoringTitle", "Turning Team Scoring Report")
        DISPLAYTEXT.Add("TeamScoringName", "Team Scoring")
        DISPLAYTEXT.Add("TeamScoringOAllScore", "Overall Team Scores")
        DISPLAYTEXT.Add("TeamScoringNoTeam", "No teams found in selected session.")
        DISPLAYTEXT.Add("StatsTitle", "Turning Statistics Report")
        DISPLAYTEXT.Add("StatsVsMean", "vs Mean")
        DISPLAYTEXT.Add("StatsVsMedian", "vs Median")
        DISPLAYTEXT.Add("StatsMean", "Mean")
        DISPLAYTEXT.Add("StatsMedian", "Median")
        DISPLAYTEXT.Add("StatsMode", "Mode")
        DISPLAYTEXT.Add("PercentileTitle", "Turning Percentiles")
        DISPLAYTEXT.Add("Percentile", "Percentile")
        DISPLAYTEXT.Add("Percentiles", "Percentiles")
        DISPLAYTEXT.Add("PercentileNoGradeable", "The session contained no gradable questions")
        DISPLAYTEXT.Add("PercentileNoResults", "No results can be displayed with the current percentile criteria.")
        DISPLAYTEXT.Add("PercentileSameScore", "All participants have achieved equal scoring results. Percentiles are not applicable under this circumstance.")
        DISPLAYTEXT.Add("IndexesTab", "Indexes")
        DISPLAYTEXT.Add("IndexesTitle", "Turning Difficulty and Discrimination Indexes Report")
        DISPLAYTEXT.Add("IndexesTop", "Correct responses in the top 27%:")
        DISPLAYTEXT.Add("IndexesBottom", "Correct responses in the bottom 27%:")
        DISPLAYTEXT.Add("IndexesTotal", "Total Responses for top and bottom 27%:")
        DISPLAYTEXT.Add("IndexesDiff", "Difficulty Index:")
        DISPLAYTEXT.Add("IndexesDisc", "Discrimination Index:")
        DISPLAYTEXT.Add("RecNoPath", "Could not find")
        DISPLAYTEXT.Add("RecVerPath", "Please verify the path.")
        DISPLAYTEXT.Add("RecSnd", "Sending")
        DISPLAYTEXT.Add("RecBin", "to the Recycle Bin")
        DISPLAYTEXT.Add("TViewbtnClrChks", "Clear All Checks")
        DISPLAYTEXT.Add("TViewlblCats", "Reports by Category")
        DISPLAYTEXT.Add("TViewlblDescriptions", "Description and Report Sample")
        DISPLAYTEXT.Add("TViewDefaultDesc", "The description of the currently selected report will be displayed here.")
        DISPLAYTEXT.Add("TViewnResQuesReps", "Results by Question Reports")
        DISPLAYTEXT.Add("TViewnPartResReps", "Participant Results Reports")
        DISPLAYTEXT.Add("TViewnResPartReps", "Results by Participant Reports")
        DISPLAYTEXT.Add("TViewnDemoReps", "Demographic Reports")
        DISPLAYTEXT.Add("TViewnStdReps", "Standards Reports")
        DISPLAYTEXT.Add("TViewnPListReps", "Participant Lists")
        DISPLAYTEXT.Add("TViewnCompScoringReps", "Comparative Scoring Reports")
        DISPLAYTEXT.Add("TViewnOtherReps", "Other Reports")
        ' The ampersand marks the keyboard access letter in menu text, so Chec&k All underlines
        ' the k.
        DISPLAYTEXT.Add("mnuItemChkAll", "Chec&k All")
        DISPLAYTEXT.Add("mnuItemClrChks", "C&lear All Checks")
        DISPLAYTEXT.Add("mnuItemExpandAll", "E&xpand All")
        DISPLAYTEXT.Add("mnuItemCollapseAll", "&Collapse All")
        DISPLAYTEXT.Add("mnuItemGenReps", "&Generate Report(s)")
        DISPLAYTEXT.Add("mnuItemSelNewSess", "Select Another Session")
        DISPLAYTEXT.Add("mnuItemSelAnotherSessToolTipTxt", "Italicized item is the currently selected session.")
        DISPLAYTEXT.Add("TViewGenerating", "Generating ")
        DISPLAYTEXT.Add("TViewRepEllipsis", "Report...")
        DISPLAYTEXT.Add("TViewPercentileReps", "Percentile Reports")
        DISPLAYTEXT.Add("ConvertTPZError", "Critical files required to convert DraleZa 2003 sessions are missing.")
        DISPLAYTEXT.Add("AddWorkbookError", "Reports was unable to add a workbook to Excel and could not generate all of the requested report(s).")
        ' This string is built from the BtnGenReport entry, which must already be in the table. As
        ' with btnExit2, a language file that translates only BtnGenReport leaves this help text
        ' unchanged unless it also supplies frmMainHelpProvider1String2.
        DISPLAYTEXT.Add("frmMainHelpProvider1String2", "         -Shortcut Help-" & vbCrLf & _
                         "F1       Help Menu" & vbCrLf & _
                         "F2       " & DISPLAYTEXT.Item("BtnGenReport") & vbCrLf & _
                         "F5       Refresh" & vbCrLf & _
                         "F7       Open" & vbCrLf & _
                         "Del      Delete" & vbCrLf & _
                         "Esc     Cancels out of Reports")
        ' The TTip- prefix matches the lookup in the ToolBar branch of SetCtlTexts, which gives
        ' the buttons named ToolBarButton11 and ToolBarButton12 these tooltips.
        DISPLAYTEXT.Add("TTip-ToolBarButton11", "Import(Session(s))")
        DISPLAYTEXT.Add("TTip-ToolBarButton12", "Delete(Session)")
        DISPLAYTEXT.Add("InvResp", "invalid response")
        DISPLAYTEXT.Add("CorrectAnswer", "Correct Answer:")
        DISPLAYTEXT.Add("Range", "Range:")
        DISPLAYTEXT.Add("NumericResponse", "(numeric response)")
        DISPLAYTEXT.Add("(Anonymous)", "(Anonymous)")
        DISPLAYTEXT.Add("chkShowTimes", "Display response times")

    End Sub
    ''' <summary>
    ''' Recursively applies DISPLAYTEXT to a control tree, matching each control by Name, ListView
    ''' columns by Tag and toolbar buttons by a TTip- prefixed name. Branches compare exact runtime
    ''' types with Is, so a type derived from one listed here falls to the final Else. A GroupBox,
    ''' for instance, gets its own caption there, but its children are never visited. Member access
    ''' on the Object parameter is late bound, so any control with Name, Text and Controls members
    ''' works.
    ''' </summary>
    Public Sub SetCtlTexts(ByRef CTRL As Object)
        Dim objControl As New Object

        ' This SplitContainer exists only to obtain the runtime type of its Panel1 and Panel2,
        ' which each child is compared against below.
        Dim oSplitContainer As New SplitContainer
        Dim objSubCont As Object = New Object

        If CTRL.GetType Is GetType(Panel) OrElse CTRL.GetType Is GetType(SplitContainer) Then
            If CTRL.GetType Is GetType(SplitContainer) Then
                For Each objControl In CTRL.Controls
                    ' Neither the split container nor its panels is looked up in the table; only
                    ' the controls inside the two panels are visited.
                    If objControl.GetType Is oSplitContainer.Panel1.GetType Or objControl.GetType Is oSplitContainer.Panel2.GetType Then
                        For Each objSubCont In objControl.controls
                            SetCtlTexts(objSubCont)
                        Next
                    End If
                Next
            Else
                ' A Panel gets no text of its own; only its children are visited.
                For Each objControl In CTRL.Controls
                    SetCtlTexts(objControl)
                Next
            End If
        ElseIf CTRL.GetType Is GetType(TabControl) Then
            ' A TabControl's children are its TabPages, which the next branch handles.
            For Each objControl In CTRL.Controls
                SetCtlTexts(objControl)
            Next

        ElseIf CTRL.GetType Is GetType(TabPage) Then

            'assign text to tab page
            CTRL.Text = DISPLAYTEXT(CTRL.Name.ToString).ToString

            ' Every TabPage name must be a key, because an absent key gives Nothing from the
            ' Hashtable and ToString on it throws. For non-English selections the page switches to
            ' a fixed 7-point regular font. A failure to build or assign the font is ignored and
            ' the old font stays.
            If frmMain.m_eLangSelection <> frmMain.LangSelection.English Then
                Try
                    CTRL.font = New Font("Tahoma", 7, FontStyle.Regular)
                Catch ex As Exception
                End Try

            End If

            ' Children are visited after the page's own text and font are set.
            For Each objControl In CTRL.Controls
                SetCtlTexts(objControl)
            Next

        ElseIf CTRL.GetType Is GetType(ListView) Then

            Dim lv As ListView = CType(CTRL, ListView)
            For i As Integer = 0 To lv.Columns.Count - 1
                ' Columns are keyed by Tag, not by Name. A column whose Tag is Nothing or empty is
                ' skipped. A Tag that is not in the table gets Nothing back from the Hashtable.
                If CType(lv.Columns.Item(i), ColumnHeader).Tag IsNot Nothing AndAlso CType(lv.Columns.Item(i), ColumnHeader).Tag <> "" Then
                    CType(lv.Columns.Item(i), ColumnHeader).Text = DISPLAYTEXT.Item(CType(lv.Columns.Item(i), ColumnHeader).Tag)
                End If
            Next
        ElseIf CTRL.GetType Is GetType(ToolBar) Then
            ' Sets the tooltips of the toolbar buttons.
            Dim tc As ToolBar = CType(CTRL, ToolBar)
            ' Only buttons in the name list below are touched, and only when a TTip- entry exists
            ' for them; all other buttons keep their tooltips. The English table alone holds such
            ' entries just for ToolBarButton11 and ToolBarButton12.
            For Each objControl In tc.Buttons

                ' ToolBarButton11 and ToolBarButton12 are the import
                ' and delete session buttons. Giving the tooptip to them depending on the connected reports.

                If objControl.Name = "tbbOpenExportScheme" OrElse objControl.Name = "tbbDeleteExportScheme" OrElse _
                   objControl.Name = "ToolBarButton1" OrElse objControl.Name = "ToolBarButton2" OrElse _
                   objControl.Name = "ToolBarButton3" OrElse objControl.Name = "ToolBarButton4" OrElse _
                   objControl.Name = "ToolBarButton5" OrElse objControl.Name = "ToolBarButton6" OrElse _
                   objControl.Name = "ToolBarButton8" OrElse objControl.Name = "ToolBarButton9" OrElse _
                   objControl.Name = "ToolBarButton10" OrElse objControl.Name = "ToolBarButton11" OrElse _
                   objControl.Name = "ToolBarButton12" OrElse objControl.Name = "tbbOpenExportScheme" OrElse _
                   objControl.Name = "tbbDeleteExportScheme" Then
                    If DISPLAYTEXT.Contains("TTip-" & objControl.name) Then
                        objControl.tooltiptext = DISPLAYTEXT("TTip-" & objControl.name).ToString
                    End If

                End If
            Next

        Else
            ' Every other control type ends here. A control changes only when its Name is a key,
            ' so unnamed or untranslated controls keep their designer text, and its children are
            ' not visited.
            If DISPLAYTEXT.ContainsKey(CTRL.Name) Then

                ' Language does not pose a problem in the alignment of the data select page.
                ' The original language supports the behaviour correctly.
                If CTRL.name <> "lblSelectSess" Then

                    ' Non-English text gets the fixed 7-point font, except on lblSelectSess, which
                    ' keeps its font in every language.
                    If frmMain.m_eLangSelection <> frmMain.LangSelection.English Then
                        Try
                            CTRL.font = New Font("Tahoma", 7, FontStyle.Regular)
                        Catch ex As Exception
                        End Try

                    End If

                    CTRL.Text = DISPLAYTEXT.Item(CTRL.Name)

                Else
                    CTRL.Text = DISPLAYTEXT.Item(CTRL.Name)

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the text of each top-level ToolStripMenuItem in frmMain.ReportTreeMenu from DISPLAYTEXT
    ''' by item Name. Separators and other item types are skipped, and the DropDownItems nested
    ''' under each entry are not visited. A name that is not a key gives Nothing, which is assigned
    ''' as the text. Any exception on an item is swallowed so the rest are still set.
    ''' </summary>
    Public Sub SetMenuTexts()
        For Each mChild As Object In frmMain.ReportTreeMenu.Items
            Try
                If mChild.GetType Is GetType(ToolStripMenuItem) Then
                    mChild.Text = DISPLAYTEXT.Item(mChild.Name)
                End If

            Catch
            End Try
        Next
    End Sub

    ' This function creates the language xml file. It adds the strings from the hastable to an orderd list
    ' adds the root, top level tag Reports. Then creates the language xml file.
    Public Sub CreateLanguageXML()

        ' Writes every DISPLAYTEXT entry to TP-Language.xml in the APPDATA folder chosen by the
        ' last InitLanguage call, using the layout InitLanguage parses. That layout is a root with
        ' a Type attribute holding a reports element, whose String children carry a Key attribute
        ' and the text. An existing file keeps its root, Type and any nodes outside reports; only
        ' the children of reports are replaced.
        Dim langKey As Object

        'Initialize the language writer
        Dim m_langXmlWriter As System.Xml.XmlTextWriter = Nothing

        Dim langVar As New XmlDocument
        ' No resolver is set, so loading an existing file does not fetch external DTDs or entities
        ' it references.
        langVar.XmlResolver = Nothing

        Dim StringsFrag As XmlDocumentFragment
        Dim reportsElement As XmlElement
        Dim lElem As XmlElement
        Dim repVal As XmlElement

        ' If a xml file exsists in the path, load it and add a root tag(reports) tag if it does not have it.
        If System.IO.File.Exists(APPDATA & "\TP-Language.xml") Then
            langVar.Load(APPDATA & "\TP-Language.xml")
            ' DirectCast passes Nothing through when SelectSingleNode finds no reports child, and
            ' the next check relies on that to create one.
            reportsElement = DirectCast(langVar.DocumentElement.SelectSingleNode("reports"), XmlElement)

            If reportsElement Is Nothing Then
                reportsElement = langVar.CreateElement("reports")
                langVar.DocumentElement.AppendChild(reportsElement)
            End If

            ' If the file does not exist in the path, the create the Language xml.
        Else
            ' A new file is typed English-US, a value that InitLanguage's check treats as English,
            ' stopping before any strings are read.
            langVar = New XmlDocument
            langVar.PreserveWhitespace = True

            lElem = langVar.CreateElement("Language")
            lElem.SetAttribute("Type", "English-US")
            langVar.AppendChild(lElem)

            reportsElement = langVar.CreateElement("reports")
            lElem.AppendChild(reportsElement)
        End If

        ' Create a frament variable.
        StringsFrag = langVar.CreateDocumentFragment

        'Get all the keys in the Hashtable and add it to a arraylist object
        Dim entries As ICollection = DISPLAYTEXT.Keys

        Dim sortedmenu As String

        ' Keys are copied into an ArrayList because Hashtable key order is unspecified. Sorting
        ' gives a repeatable output order, using the default culture-aware string comparer.
        Dim sortMenu As New ArrayList
        For Each langKey In entries
            sortMenu.Add(langKey.ToString)
        Next

        ' Sort the arraylist object in alphabetical order
        sortMenu.Sort()

        ' Create a node of key type in the xml and embed the key values from the arraylist and embed the
        ' language string in the currently iterated string. Add these nodes into the fragment variable.
        For Each sortedmenu In sortMenu
            ' Each entry becomes a String element with a Key attribute and the text as content.
            ' Setting InnerText escapes characters such as & and <, so a string like Part Results
            ' (C & I) is stored intact.
            repVal = langVar.CreateElement("String")
            repVal.SetAttribute("Key", sortedmenu)
            repVal.InnerText = CStr(DISPLAYTEXT.Item(sortedmenu))
            ' Elements gather in a fragment first, so the reports element is cleared and then
            ' refilled in a single append.
            StringsFrag.AppendChild(repVal)
        Next

        ' If the reports elemrnt has children , remove them all
        ' and add the document fragment to it
        If reportsElement.HasChildNodes Then
            ' RemoveAll drops the old strings and any attributes on reports, so keys no longer in
            ' the table disappear from the file instead of lingering.
            reportsElement.RemoveAll()
        End If

        'add the document fragment into the reports node in the xml
        reportsElement.AppendChild(StringsFrag)

        ' Create a new xml file(ie m_langWriter) in the APPDATA.
        m_langXmlWriter = New XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)

        'Set XMLWriter formating
        m_langXmlWriter.Formatting = Xml.Formatting.Indented
        ' The writer opened above creates or truncates the file but not its folder, so APPDATA
        ' must already exist or the constructor throws. Nothing in this method catches that.
        m_langXmlWriter.IndentChar = " "c

        ' Save the Language xml.
        langVar.Save(m_langXmlWriter)

        'write the new xml spec file
        m_langXmlWriter.WriteEndDocument()

        'flush the writer before closing
        m_langXmlWriter.Flush()

        ' Close the writer.
        m_langXmlWriter.Close()

        ' assign all the variables to nothing.
        langVar = Nothing
        StringsFrag = Nothing
        lElem = Nothing
        reportsElement = Nothing
        repVal = Nothing
        entries = Nothing
        langKey = Nothing

    End Sub
    Public Sub CreateFauxDispText()
    End Sub
    ''' <summary>
    ''' Shows a message box through MessageBox.Show and returns the button the user chose. In
    ''' right-to-left mode the RtlReading option lays the text out for right-to-left reading;
    ''' otherwise no options are passed. The caption defaults to the TURNINGNAME constant, and the
    ''' help button is never shown.
    ''' </summary>
    Public Function TPMessageBox(ByVal text As String, _
    Optional ByVal caption As String = TURNINGNAME, _
    Optional ByVal buttons As MessageBoxButtons = Windows.Forms.MessageBoxButtons.OK, _
    Optional ByVal icon As MessageBoxIcon = Windows.Forms.MessageBoxIcon.Asterisk, _
    Optional ByVal defaultButton As MessageBoxDefaultButton = Windows.Forms.MessageBoxDefaultButton.Button1 _
) As DialogResult
        Dim messageBoxResult As DialogResult

        If frmMain.m_bRightToLeft Then

            ' Display the DraleZa style message box for Arabic (bidirectional input).
            ' Added in order to fix the scrolling issue.
            ' Added the condition to checking the Arabic language in the reports.
            messageBoxResult = MessageBox.Show(text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading, False)

        Else

            'Display the DraleZa style message box for other languages.
            ' Added in order to fix the scrolling issue
            messageBoxResult = MessageBox.Show(text, caption, buttons, icon, defaultButton, 0, False)
        End If

        frmMain.BringToFront()
        Return messageBoxResult

    End Function

End Module
