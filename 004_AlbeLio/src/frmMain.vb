' Main window of a report generator. It settles the document and app-data folder roots from
' command-line switches and settings.xml, lists the .tpz session archives found in a Sessions or
' Sessions\Backup folder, and unpacks the selected session into a "Current Report" working folder
' as TPSession.xml. The session element's application attribute then picks which report leaves
' FillReportTree puts into the checkable report tree. GenerateReport walks the checked leaves and
' passes each leaf key through ReportSelection to its report builder, and it bundles the output
' when more than one leaf is checked. Shared flags such as m_bOnHold, m_bCancelBundle and
' m_bCancelReport tie together the Generate/Cancel button, form closing, the toolbar and the
' keyboard shortcuts. List selection, the session tab and the session drop-down menu each reload
' the working folder, so it follows the session last chosen.
Imports AlbeLio.TPReportsOther
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Public Class frmMain

#Region "Declarations"
  ''' <summary>
  ''' Re-entry guard for DeleteSession: while a delete is recycling files, a second delete request
  ''' only beeps and returns.
  ''' </summary>
  Private m_bInDelete As Boolean
  ''' <summary>
  ''' Set by the Cancel branch of BtnGenReport_Click and tested by GenerateReport before each leaf,
  ''' so a cancel takes effect at the next report boundary rather than in the middle of a report.
  ''' </summary>
  Private m_bCancelBundle As Boolean
  Private m_bShowCurrent As Boolean

  ''' <summary>
  ''' Column index of the last header click in either session list; ListViewSort compares the new
  ''' click against it to decide between flipping the direction and starting a fresh sort.
  ''' </summary>
  Private m_iLastColClicked As Integer
  ''' <summary>
  ''' Sort direction passed to MyComparer, either 1 or 2; ListViewSort resets it to 1 on a new
  ''' column and toggles it on a repeat click of the same column.
  ''' </summary>
  Private m_iSortOrder As Integer
  ''' <summary>
  ''' Archive path that SaveSession hands to NewZip; it has to hold a full target path before
  ''' SaveSession is called.
  ''' </summary>
  Private m_sMSaveName As String
  Private m_bALeafChecked As Boolean = False
  Private Keys As System.Windows.Forms.Keys

  ''' <summary>
  ''' The two drop-down fonts differ only in style: the italic one marks the menu entry for the
  ''' selected session, and m_iSelectedSessionIndex records which entry carries it so the mark can
  ''' be moved back to regular later.
  ''' </summary>
  Private DropDownItemRegularFont As Font = New Font("Tahoma", 8, FontStyle.Regular)
  Private DropDownItemSelectedFont As Font = New Font("Tahoma", 8, FontStyle.Italic)
  ''' <summary>
  ''' Index into mnuItemSelNewSess.DropDownItems of the italic entry; handlers index DropDownItems
  ''' with it directly, so it must stay below the menu's item count.
  ''' </summary>
  Private m_iSelectedSessionIndex As Integer

  ''' <summary>
  ''' Application type that the current report tree was built for. The -1 matches no Applications
  ''' member, so the first session carrying an application attribute always rebuilds the tree.
  ''' </summary>
  Private m_iApp As Applications = -1

  ''' <summary>
  ''' The 26 single-letter column names in order, A through Z.
  ''' </summary>
  Public Const ExcelColumns As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
  Public bWorkbookError As Boolean = False
  ''' <summary>
  ''' Becomes True only after InitializeComponent, so CheckedChanged events raised while the
  ''' designer code sets initial control states do not reach FillSessions.
  ''' </summary>
  Private m_bInitialized As Boolean = False
  ''' <summary>
  ''' Set by FillSessions when the /xl switch finds the live session under the system temp folder;
  ''' CopyTPZtoCurrentReport and the drop-down handler then read TPSession.xml from there instead of
  ''' from USERAPPDATA.
  ''' </summary>
  Private m_bCurSessionInTemp As Boolean = False
  ''' <summary>
  ''' Active UI language: Arabic turns on m_bRightToLeft, and French, Dutch and Russian get the
  ''' smaller bold label fonts in SetForeignLanguage.
  ''' </summary>
  Public m_eLangSelection As LangSelection = LangSelection.English
#End Region
  ' This enumeration contains the members of the Applications enumeration.
  Public Enum Applications
    ''' <summary>
    ''' Members are numbered from 0, which is why the -1 start value of m_iApp equals none of them.
    ''' </summary>
    TurningPoint
    TestingPoint
    TurningPointAnywhere
  End Enum
  Public Enum LangSelection
    ''' <summary>
    ''' Numbering starts at 1, so the members run 1 to 15 in the order listed and 0 is not a valid
    ''' selection.
    ''' </summary>
    English = 1
    Dutch
    French
    Japanese
    Korean
    Portuguese
    Spanish
    Czech
    German
    Russian
    Arabic
    Hungarian
    Italian
    Swedish
    Danish
  End Enum
  ''' <summary>
  ''' Named numeric arguments for the automation calls made by the report builders. Several names
  ''' share a value (xlDelimited and xlContinuous are both 1, and three members are 0), so a number
  ''' cannot be mapped back to a single name through this enum.
  ''' </summary>
  Public Enum OfficeConst
    xlBottom = -4107
    xlleft = -4131
    xlcenter = -4108
    xlRight = -4152
    xlDown = -4121
    xlDelimited = 1
    xlLandscape = 2
    xlContinuous = 1
    xlEdgeLeft = 7
    xlEdgeRight = 10
    xlEdgeTop = 8
    xlEdgeBottom = 9
    wdPageNumberStyleArabic = 0
    wdSeparatorHyphen = 0
    wdAlignPageNumberCenter = 1
    msoPropertyTypeString = 4
    xlInsideHorizontal = 12
    xlInsideVertical = 11
  End Enum

#Region "Generic Structures"
  Public Structure ReportInfo
    Dim HasResponses As Boolean
    Dim PartResps() As PartInfo
  End Structure
  Public Structure DemoInfo
    Dim Question As String
    Dim AnswerCnt As Long
    Dim Answers() As String
    Dim Responses As String
  End Structure
  ' In SortInfo.Data() all single responses are numbers representing indexes.
  '   For Multi-Responses there is only one item in this array and the 
  '   response itself is a string of indexes delimited by commas (,)
  '   for example 1,2,5,7
  ' SortInfo contains 2 attributes.  Data and Total
  ' When the SortInfo represents Single responses the Total is always 0.
  ' For string responses Total represents the index in SortInfo.Data() which holds the aggregated string data.
  ' SortInfo.Data() holds the actual data The total number of elements will vary with the total number of answer options.
  Public Structure SortInfo
    ''' <summary>
    ''' Per the comment above, Total is 0 for single responses and, for string responses, an index
    ''' into Data rather than a count.
    ''' </summary>
    Dim Total As Long
    Dim Data() As String
  End Structure
  ''' <summary>
  ''' Response counts for crossing one question against a demographic question, with per-option
  ''' totals and the answer counts of both sides.
  ''' </summary>
  Public Structure CrossInfo
    Dim Responses() As Long
    Dim DemoTotals() As Long
    Dim DemoAnsCount As Long
    Dim QuesAnsCount As Long
  End Structure
#End Region
#Region "Specific Menu Structures"
  Public Structure PartInfo
    Dim CTotal As Integer
    Dim PTotal As Long
    Dim Responses As String
  End Structure
  Public Structure RankItemInfo
    Dim Title As String
    Dim AxisInfo() As Double
  End Structure
  Public Structure RankingInfo
    Dim RankID As String
    Dim AxisTitles() As String
    Dim AxisScale As Double
    Dim RankItemsCount As Long
    Dim RankItems() As RankItemInfo
    Dim Used As Boolean
  End Structure
#End Region

  ''' <summary>
  ''' Re-entry guard for ReportTree_AfterCheck: while it is True, the AfterCheck events raised by
  ''' CheckChildren setting each leaf return at once instead of cascading again.
  ''' </summary>
  Private m_bChecked As Boolean = False

  ''' <summary>
  ''' user32 entry points that ActivatePrevInstance uses to restore a minimized window and then
  ''' bring it to the foreground.
  ''' </summary>
  Declare Function OpenIcon Lib "user32" Alias "OpenIcon" (ByVal hwnd As IntPtr) As Integer
  Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As IntPtr) As Integer
  <STAThread()> _
  Public Shared Sub Main()
    ' Saves the starting thread culture in m_oOriginalCulture before the form and its language
    ' setup run, then runs the My.Forms default instance as the main window.
    m_oOriginalCulture = Threading.Thread.CurrentThread.CurrentCulture
    Application.Run(My.Forms.frmMain)
  End Sub
  Public ReadOnly Property m_bRightToLeft() As Boolean
    Get
      ' Right-to-left layout is tied to Arabic only; every other language reads left to right.
      If m_eLangSelection = LangSelection.Arabic Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property
  Public Sub New()
    MyBase.New()
    ' EnableVisualStyles is called before InitializeComponent so the controls are created with
    ' visual styles applied.
    Application.EnableVisualStyles()
    'This call is required by the Windows Form Designer.  
    InitializeComponent()
    'Add any initialization after the InitializeComponent() call
    m_bInitialized = True

    ' The tooltips are filled from Language.DISPLAYTEXT, so the looked-up texts depend on the
    ' language tables that are available when the form is constructed.
    Dim toolTip1 As New ToolTip()
    toolTip1.SetToolTip(BtnClearBkUpSession, Language.DISPLAYTEXT("BtnClearBkUpSessionTTip"))
    toolTip1.SetToolTip(optSessions, Language.DISPLAYTEXT("optSessionsTTip"))
    toolTip1.SetToolTip(optBackup, Language.DISPLAYTEXT("optBackupTTip"))

    ' Wired by hand because BtnClearBkUpSession_Click has no Handles clause; without this line the
    ' clear-backup button would do nothing.
    AddHandler BtnClearBkUpSession.Click, AddressOf BtnClearBkUpSession_Click
  End Sub

#Region "Form Actions"
#Region "Main Form"
  Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' A session load or report run in progress (m_bOnHold) sets the cancel flag and then ends the
    ' whole process with End, rather than letting the form close normally with work still pending.
    If m_bOnHold Then
      m_bCancelReport = True
      End
    End If
  End Sub

  ''' <summary>
  ''' Startup order matters here: the switches pick the folder roots, the language texts load before
  ''' any label is set, every folder exists before FillSessions lists it, and m_frmMain is published
  ''' before the session list is built.
  ''' </summary>
  Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Dim iCurArg As Integer
    Dim aCmdArgs() As String

#Region "Get Any Command Line Options"
    ' Element 0 of GetCommandLineArgs is the executable path. The loop checks every element, so
    ' /xl or /lite is honoured in any position here, although FillSessions looks only at the first
    ' argument after the path.
    aCmdArgs = System.Environment.GetCommandLineArgs
    If aCmdArgs.Length > 0 Then
      tmrCmdLine.Enabled = True
      For iCurArg = 0 To aCmdArgs.Length - 1
        If aCmdArgs(iCurArg).ToString = "/xl" Then
          bFromTestingPoint = True
        ElseIf aCmdArgs(iCurArg).ToString = "/lite" Then
          bFromTPAnywhere = True
        End If
      Next
    End If
#End Region

#Region "INITIALIZE THIS FORM"

    ' SetText loads the language tables before InitValues reads header labels from them and before
    ' RTLAlignForm mirrors the layout for right-to-left languages.
    SetText()
    InitValues()
    Language.RTLAlignForm(Me)

    'Make sure that report 2006 doesn't get started twice.  Only allow it to run once.
    If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
      ActivatePrevInstance()
    End If

    lblCategoryTitle.Text = Language.DISPLAYTEXT.Item("RepOpts")
#End Region

#Region "BUILD folders in My Documetns"

    ' Without a switch, the documents root comes from the tpsavepath element of settings.xml, and
    ' Personal is used when the file, the element or the named folder is missing or the text is
    ' empty. With /xl or /lite, USERAPPDATA is also repointed under ApplicationData.
    If Not bFromTestingPoint AndAlso Not bFromTPAnywhere Then
      Dim oDoc As New Xml.XmlDocument
      ' A null XmlResolver keeps Load from fetching external DTDs or entities that the settings
      ' file might reference.
      oDoc.XmlResolver = Nothing
      Dim xelPath As Xml.XmlElement
      If IO.File.Exists(USERAPPDATA & "\settings.xml") Then
        oDoc.Load(USERAPPDATA & "\settings.xml")
        xelPath = oDoc.SelectSingleNode("settings").SelectSingleNode("tpsavepath")
      End If

      ' For example, a tpsavepath of D:\Work that exists gives a root of D:\Work plus the fixed
      ' subfolder name, while a tpsavepath naming a deleted folder falls back to Personal.
      If xelPath IsNot Nothing AndAlso xelPath.InnerText <> "" AndAlso IO.Directory.Exists(xelPath.InnerText) Then
        m_sMyDocs = xelPath.InnerText & "\TurningPoint"
      Else 'Set as default
        m_sMyDocs = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint"
      End If

      oDoc = Nothing
      xelPath = Nothing
    ElseIf bFromTestingPoint Then
      m_sMyDocs = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TestingPoint"
      USERAPPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                    "\Turning Technologies\TestingPoint"
    Else
      m_sMyDocs = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint AnyWhere"
      USERAPPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                    "\Turning Technologies\TurningPoint AnyWhere"
    End If

    ' Creates the root, Sessions and Sessions\Backup folders that FillSessions, CopySession,
    ' DeleteSession and the clear-backup button build their paths from.
    If Not IO.Directory.Exists(m_sMyDocs) Then
      IO.Directory.CreateDirectory(m_sMyDocs)
    End If

    If Not IO.Directory.Exists(m_sMyDocs & "\Sessions") Then
      IO.Directory.CreateDirectory(m_sMyDocs & "\Sessions")
    End If

    If Not IO.Directory.Exists(m_sMyDocs & "\Sessions\Backup") Then
      IO.Directory.CreateDirectory(m_sMyDocs & "\Sessions\Backup")
    End If

    ' Export Schemes is seeded only when the folder is first created: the schemes archive next to
    ' the executable is unzipped into it, and later starts leave its contents untouched.
    If Not IO.Directory.Exists(m_sMyDocs & "\Export Schemes") Then
      IO.Directory.CreateDirectory(m_sMyDocs & "\Export Schemes")
      Dim zip As New Chilkat.Zip
      zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
      zip.OpenZip(Application.StartupPath & "\schemes")
      zip.Unzip(m_sMyDocs & "\Export Schemes")
      zip.CloseZip()
      zip = Nothing
    End If
#End Region
#Region "Building temp folders if the EXE is run outside of TestingPoint or TurningPoint"

    ' Working folders under USERAPPDATA: Current Report receives the unpacked session that reports
    ' read, Current Session is where the live session is looked for, and Bundle is emptied and
    ' refilled for each bundled run.
    If IO.Directory.Exists(USERAPPDATA & "\Current Report") = False Then
      IO.Directory.CreateDirectory(USERAPPDATA & "\Current Report")
    End If

    If IO.Directory.Exists(USERAPPDATA & "\Current Session") = False Then
      IO.Directory.CreateDirectory(USERAPPDATA & "\Current Session")
    End If

    If IO.Directory.Exists(USERAPPDATA & "\Temp") = False Then
      IO.Directory.CreateDirectory(USERAPPDATA & "\Temp")
    End If
    If IO.Directory.Exists(USERAPPDATA & "\Bundle") = False Then
      IO.Directory.CreateDirectory(USERAPPDATA & "\Bundle")
    End If

    ' The short pause followed by DoEvents processes pending window messages before the session
    ' list is built.
    Thread.Sleep(200)
    System.Windows.Forms.Application.DoEvents()
#End Region

    ' Publishes this instance through a shared field so that code outside the form can reach it.
    m_frmMain = Me
    ' If the button was not already checked, this raises optSessions_CheckedChanged, which shows
    ' SessionView, hides the backup controls and fills the list.
    optSessions.Checked = True

    lblRefresh.Text = Language.DISPLAYTEXT.Item("SessViewF5Key")
    System.Windows.Forms.Application.DoEvents()

    FillSessions()
    SessionView.Focus()
    ' Starts with the placeholder preview until a report leaf is selected.
    pbReportSample.Image = pbReportSample.InitialImage
    Me.Refresh()

  End Sub

#Region "Session Tab Subs/Functions"

  Private Sub optSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSessions.CheckedChanged
    ' The event also fires on uncheck; only the check branch switches views, and the drop-down is
    ' rebuilt in both cases.
    If Not m_bInitialized Then Exit Sub

    If optSessions.Checked = True Then
      SessionView.Visible = True
      BackupView.Visible = False
      BtnClearBkUpSession.Visible = False
      Call FillSessions()
    End If

    Call FillSessionsDropDown()

  End Sub
  ''' <summary>
  ''' Lets the user pick one or more .tpz archives, copies each into the active sessions folder
  ''' through CopySession, refills the list and then selects the entry for the last file picked.
  ''' m_bOnHold stays True throughout, so the toolbar delete refuses to run and closing the form
  ''' ends the process.
  ''' </summary>
  Private Sub LoadSession()
#Region "LoadSession2"
    Dim iCntr As Integer
#Region "Variable Declarations"
    Dim sSessionName As String
    Dim sFinName As String
    Dim sMSaveName As String
#End Region

    m_bOnHold = True
    Cursor = Cursors.WaitCursor
    System.Windows.Forms.Application.DoEvents()

    OpenFileDialog1.Title = Language.DISPLAYTEXT("LoadTPSess2")
    OpenFileDialog1.DefaultExt = ".tpz"
    OpenFileDialog1.Filter = Language.DISPLAYTEXT("LoadTPSessTPSess2") & " (*.tpz) |*.tpz"
    OpenFileDialog1.FilterIndex = 0
    OpenFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    ' The cancel path has to restore m_bOnHold and the cursor itself, because it leaves before the
    ' shared cleanup at the end.
    If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
      m_bOnHold = False
      Cursor = Cursors.Default 'need this here
      Exit Sub
    End If

    ' Disable SessionView drawing while the new folder(s) are undergoing 
    ' copy in a folder that has previously been loaded to the temp location.
    SessionView.BeginUpdate()

    ' An upper bound of 0 means exactly one file. CopySession returns Nothing when no rename was
    ' needed, so the plain name is kept: picking C:\x\Week1.tpz with no clash gives sFinName
    ' "Week1.tpz".
    If UBound(OpenFileDialog1.FileNames) = 0 Then
      sSessionName = OpenFileDialog1.FileName
      sSessionName = sSessionName.Substring(sSessionName.LastIndexOf("\") + 1)
      sFinName = CopySession(OpenFileDialog1.FileNames(0), sSessionName)
      If sFinName Is Nothing Then
        sFinName = sSessionName
      End If
      sMSaveName = OpenFileDialog1.FileName
    Else
      'go through each of the selected files
      For iCntr = 0 To UBound(OpenFileDialog1.FileNames)

        ' With several files, only the last one's resulting name decides which list entry gets
        ' selected afterwards; the others are just copied.
        sSessionName = OpenFileDialog1.FileNames(iCntr)
        sSessionName = sSessionName.Substring(sSessionName.LastIndexOf("\") + 1)
        'copy the sessions
        If iCntr = UBound(OpenFileDialog1.FileNames) Then
          sFinName = CopySession(OpenFileDialog1.FileNames(iCntr), sSessionName)
          If sFinName Is Nothing Then
            ' The fallback here is the full path rather than the bare name, but the Substring
            ' after the last backslash below reduces both forms to the same file name.
            sFinName = OpenFileDialog1.FileNames(iCntr)
          End If
        Else
          Call CopySession(OpenFileDialog1.FileNames(iCntr), sSessionName)
        End If
        If iCntr = 1 Then
          sMSaveName = OpenFileDialog1.FileNames(iCntr)
        End If
      Next
    End If

    ' The list is refilled before searching, so the newly copied archives are already present as
    ' items.
    FillSessions()

    Dim sSess As String
    ' Strips the folder and the extension to match the item text FillSessions produces; for
    ' example, C:\x\Week1.tpz becomes Week1.
    sSess = sFinName.Substring(sFinName.LastIndexOf("\") + 1)
    sSess = sSess.Remove(sSess.LastIndexOf("."))
    Dim iSel As Integer

    ' Selects the first item whose text matches, deselecting each item passed on the way there.
    For iCntr = 0 To SessionView.Items.Count - 1 Step 1
      If SessionView.Items(iCntr).Text = sSess Then
        SessionView.Items(iCntr).Selected = True
        iSel = iCntr
        Exit For
      End If
      SessionView.Items(iCntr).Selected = False
    Next
    Cursor = Cursors.Default 'need this here
    ' EndUpdate pairs with the BeginUpdate above, so the list repaints once with its final
    ' contents and selection.
    SessionView.EndUpdate()
    System.Windows.Forms.Application.DoEvents() 'this should be here

    m_bOnHold = False
#End Region
  End Sub

  ''' <summary>
  ''' Copies an archive into Sessions or Sessions\Backup, chosen by which list is visible. A taken
  ''' name gets the localized copy prefix repeated until it is free: if Week1.tpz and "Copy of
  ''' Week1.tpz" both exist, the result is "Copy of Copy of Week1.tpz". Returns the new name, or
  ''' Nothing when the original name was free.
  ''' </summary>
  Private Function CopySession(ByVal SourcePath As String, ByVal SessionName As String) As String
#Region "Private Function CopySession2"
    Dim bNewCopy As Boolean
    Dim bExists As Boolean = False
    Dim sDir As String
    Dim sNewName As String

    ' The folder follows BackupView visibility, the same test FillSessions uses, so a copy lands
    ' in the folder that is then listed.
    sDir = IIf(BackupView.Visible = True, m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")
    If File.Exists(sDir & "\" & SessionName) Then
      bNewCopy = True
      Try
        sNewName = Language.DISPLAYTEXT.Item("CpySessCpyOf") & " " & SessionName
        Do While File.Exists(sDir & "\" & sNewName)
          sNewName = Language.DISPLAYTEXT.Item("CpySessCpyOf") & " " & sNewName
        Loop

        File.Copy(SourcePath, sDir & "\" & sNewName, True)
      Catch ex As Exception
        ' Any failure of the localized attempt, such as a prefix that makes the file name invalid,
        ' falls back to the fixed English prefix below.
        bExists = True
      End Try

      If bExists Then
        sNewName = "Copy of " & SessionName
        Do While File.Exists(sDir & "\" & sNewName)
          sNewName = "Copy of " & sNewName
        Loop
        File.Copy(SourcePath, sDir & "\" & sNewName, True)
      End If
    Else
      ' With no clash sNewName is never assigned, which is what makes the function return Nothing
      ' for an untouched name.
      File.Copy(SourcePath, sDir & "\" & SessionName, True)
    End If

    Return sNewName
#End Region
  End Function

  ''' <summary>
  ''' Rebuilds the visible list from the .tpz files in Sessions or Sessions\Backup; each item's text
  ''' is the file name without extension and its subitem is the creation time. A first argument of
  ''' /cur, /xl or /lite adds a red entry tagged "Current Session" when the matching TPSession.xml
  ''' exists. The drop-down is rebuilt at the end so its entries match the list.
  ''' </summary>
  Private Sub FillSessions()
#Region "FillSessions2"
#Region "Variable Declarations"
    Dim iCntr As Integer
    Dim CurView As ListView
    Dim lstCurItem As ListViewItem
    Dim lstPreFix As ListViewItem
    Dim sSessName As String

    Dim sMyDocs As String
    Dim cmdLine() As String
    Dim aFileList() As String
#End Region

    If optSessions.Checked = True Then
      CurView = SessionView
    Else
      CurView = BackupView
    End If
    CurView.Items.Clear()
    ' Dropping the comparer left by ListViewSort stops it from re-sorting on each Add, so items
    ' stay in the order they are added.
    CurView.ListViewItemSorter = Nothing

    sMyDocs = IIf(BackupView.Visible = True, m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")

    aFileList = System.IO.Directory.GetFiles(sMyDocs)
    ' Get the command line arguments.
    cmdLine = System.Environment.GetCommandLineArgs()

    CurView.BeginUpdate()

    ' Only the first argument after the executable is tested, so the live-session switch has to
    ' come first on the command line.
    If cmdLine.Length > 1 Then
      If cmdLine(1) = "/cur" Then
        If File.Exists(USERAPPDATA & "\Current Session\TPSession.xml") Then
          ' The current-session entry always goes into SessionView, even while CurView is the
          ' backup list.
          lstCurItem = SessionView.Items.Add(Language.DISPLAYTEXT("CurSess"), 2)
          lstCurItem.Tag = "Current Session"
          lstCurItem.SubItems.Add(Convert.ToString(Format(Date.Today, "short date")))
          lstCurItem.ForeColor = System.Drawing.Color.Red
          lstCurItem.Selected = True
        End If
      ElseIf cmdLine(1) = "/xl" Then
        ' /xl reads the live session from the system temp folder, and the flag records that for
        ' later copies.
        If File.Exists(System.IO.Path.GetTempPath & "Turning Technologies\TestingPoint\Current Session\TPSession.xml") Then
          m_bCurSessionInTemp = True
          lstCurItem = SessionView.Items.Add(Language.DISPLAYTEXT("CurSess"), 2)
          lstCurItem.Tag = "Current Session"
          lstCurItem.SubItems.Add(Convert.ToString(Format(Date.Today, "short date")))
          lstCurItem.ForeColor = System.Drawing.Color.Red
          lstCurItem.Selected = True
        End If
      ElseIf cmdLine(1) = "/lite" Then
        If File.Exists(USERAPPDATA & "\Current Session\TPSession.xml") Then
          lstCurItem = SessionView.Items.Add(Language.DISPLAYTEXT("CurSess"), 2)
          lstCurItem.Tag = "Current Session"
          lstCurItem.SubItems.Add(Convert.ToString(Format(Date.Today, "short date")))
          lstCurItem.ForeColor = System.Drawing.Color.Red
          lstCurItem.Selected = True
        End If

      End If
    End If
    'Cycle through the list of files and add then to the view
    For iCntr = 0 To aFileList.Length - 1 Step 1
      Try
        ' Only names ending exactly in lower-case .tpz are listed. A name with no dot makes
        ' Substring throw, and the empty Catch skips that file.
        If aFileList(iCntr).Substring(aFileList(iCntr).LastIndexOf(".")) = ".tpz" Then
          ' LastIndexOfAny splits on either slash, so the bare file name is taken whichever
          ' separator the path uses.
          sSessName = aFileList(iCntr).Substring(aFileList(iCntr).LastIndexOfAny("\/".ToCharArray) + 1)
          sSessName = sSessName.Remove(sSessName.LastIndexOf("."))
          lstPreFix = CurView.Items.Add(sSessName, 2)
          ' Setting Name to the text lets other code find the item by session name through
          ' Items(name), as mnuItemSelNewSess_DropDownItemClicked does; the current-session item
          ' gets no Name.
          lstPreFix.Name = lstPreFix.Text
          lstPreFix.SubItems.Add(Convert.ToString(File.GetCreationTime(aFileList(iCntr))))
        End If

      Catch exFile As Exception
      End Try
    Next
    ' The first SessionView item is selected even when the backup list is the one being filled.
    If SessionView.Items.Count > 0 Then SessionView.Items(0).Selected = True
    CurView.EndUpdate()

    FillSessionsDropDown()

    lstCurItem = Nothing
#End Region
  End Sub

  ''' <summary>
  ''' A True result also means the report tree now matches the session's application type.
  ''' </summary>
  Public Function CopyTPZtoCurrentReport() As Boolean
    ' Tries to copy the selected session to the CURRENT REPORT location.
    '   If the session was successfully copied or unzipped to the CURRENT REPORT directory
    '   then this function returns True, otherwise it returns False.

#Region "Function CopyTPZtoCurrentReport2"
    Dim CurView As ListView
    Dim xmlReport As New Xml.XmlDocument
    Dim sDir As String = USERAPPDATA & "\Current Report"

    If optSessions.Checked = True Then
      CurView = SessionView
    Else
      CurView = BackupView
    End If

    If CurView.SelectedItems.Count = 0 Then
      Language.TPMessageBox(Language.DISPLAYTEXT("ChgStepSelSess"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      Return False
    End If

    Dim sPathToCurSession As String = ""
    If m_bCurSessionInTemp Then
      sPathToCurSession = System.IO.Path.GetTempPath & "Turning Technologies\TestingPoint\Current Session\TPSession.xml"
    Else
      sPathToCurSession = USERAPPDATA & "\Current Session\TPSession.xml"
    End If

    ' Only the red entry built by FillSessions carries this tag; archive items have no tag.
    If CurView.SelectedItems(0).Tag = "Current Session" Then
      If IO.File.Exists(sPathToCurSession) Then
        'Change the name of the current report & Copy the CURRENT SESSION 
        '   into the CURRENT REPORT to get the latest
        m_sSessionName = Language.DISPLAYTEXT("CurSess")
        ' File.Copy without the overwrite flag throws when the target exists, so the old
        ' TPSession.xml is removed first.
        If IO.File.Exists(sDir & "\TPSession.xml") Then
          IO.File.Delete(sDir & "\TPSession.xml")

        End If
        IO.File.Copy(sPathToCurSession, sDir & "\TPSession.xml")

      Else
        Language.TPMessageBox(Language.DISPLAYTEXT("MsgNoSessionText"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        FillSessions()
        Return False
      End If

    Else 'IF REPORT IS NOT THE CURRENT SESSION

      m_sSessionName = CurView.SelectedItems(0).Text

      ' For an archive, the whole working folder is emptied before unzipping so that no file from
      ' the previous session mixes with the new one.
      m_bOnHold = True
      DeleteFiles(sDir)

      If optSessions.Checked = True Then
        ' The archive may have been removed since the list was built; the user sees the
        ' refresh-hint text and the function returns False with m_bOnHold cleared.
        If IO.File.Exists(m_sMyDocs & "\Sessions\" & m_sSessionName & ".tpz") = False Then
          Language.TPMessageBox(Language.DISPLAYTEXT("SessViewF5Key"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
          m_bOnHold = False
          Return False
        End If
        UnZipFile(m_sMyDocs & "\Sessions\" & CurView.SelectedItems(0).Text & ".tpz", sDir)
      Else
        If IO.File.Exists(m_sMyDocs & "\Sessions\Backup\" & m_sSessionName & ".tpz") = False Then
          Language.TPMessageBox(Language.DISPLAYTEXT("SessViewF5Key"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
          m_bOnHold = False
          Return False
        End If
        UnZipFile(m_sMyDocs & "\Sessions\Backup\" & CurView.SelectedItems(0).Text & ".tpz", sDir)
      End If

      ' Archives that tpzNeedsConverted reports on are converted in place before the XML is read
      ' below.
      If tpzNeedsConverted(sDir) Then
        tpzConvert(sDir)
      End If
    End If

    'Load the file with the XML Elements/attibutes
    xmlReport.XmlResolver = Nothing
    Try
      ' A missing or unreadable TPSession.xml ends here with a no-data message, and False sends
      ' callers back to the session tab.
      xmlReport.Load(USERAPPDATA & "\Current Report\TPSession.xml")
    Catch ex As Exception
      xmlReport = Nothing
      m_bOnHold = False
      Language.TPMessageBox(Language.DISPLAYTEXT("ChgStepNoData"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      Return False
    End Try

    'try to check if the new ones have attributes.  if not then just display TurningPoint Reports.
    If xmlReport.SelectSingleNode("session").Attributes("application") IsNot Nothing Then
      ' The attribute is compared in upper case, so "Assessments" and "ASSESSMENTS" both select
      ' the tree of the second case label; an unknown value gets the default tree.
      Select Case xmlReport.SelectSingleNode("session").Attributes("application").Value.ToUpper
        Case "TURNINGPOINT"
          ' The tree is rebuilt only when the type changes, so the user's checks survive a switch
          ' between two sessions of the same type.
          If m_iApp <> Applications.TurningPoint Then
            FillReportTree(Applications.TurningPoint)
            m_iApp = Applications.TurningPoint
          End If
        Case "ASSESSMENTS", "TESTINGPOINT"
          If m_iApp <> Applications.TestingPoint Then
            FillReportTree(Applications.TestingPoint)
            m_iApp = Applications.TestingPoint
          End If
        Case "TP ANYWHERE"
          If m_iApp <> Applications.TurningPointAnywhere Then
            FillReportTree(Applications.TurningPointAnywhere)
            m_iApp = Applications.TurningPointAnywhere
          End If
        Case Else
          If m_iApp <> Applications.TurningPoint Then
            FillReportTree(Applications.TurningPoint)
            m_iApp = Applications.TurningPoint
          End If
      End Select
    Else
      ' With no application attribute the default tree is rebuilt on every call, which clears all
      ' checks, and m_iApp is left as it was.
      FillReportTree(Applications.TurningPoint)
    End If

    m_bOnHold = False
    Return True
#End Region
  End Function

  ''' <summary>
  ''' Runs every checked leaf or, when bDblClick is True, only LeafNode. Each leaf's Tag (its key)
  ''' goes to ReportSelection. With two or more leaves every report is written as part of a bundle
  ''' and MakeBundle combines them at the end; a single report leaves the Bundle folder emptied. The
  ''' tree and option checkboxes are disabled during the run and re-enabled on each exit path below.
  ''' </summary>
  Private Sub GenerateReport(Optional ByVal bDblClick As Boolean = False, Optional ByRef LeafNode As TreeNode = Nothing)
#Region "GenerateReport2"
#Region "Variable Declarations"
    Dim sTempDir As String = USERAPPDATA & "\Temp"
    Dim sCurReport As String = USERAPPDATA & "\Current Report"

    Dim bBundle As Boolean = False
    Dim bMultiChecked As Boolean
    Dim Bundle As TreeNode
    Dim Leaf As TreeNode
    Dim iCurBundle As Integer

    Dim aLeafNames As New List(Of String)
    Dim aBundleNames As New List(Of String)

    Dim lvwBundle As New ListViewItem
    Dim sMScoreSess As String = ""
    Dim xmlReport As New Xml.XmlDocument
#End Region

    xmlReport.XmlResolver = Nothing
    Try
      xmlReport.Load(sCurReport & "\TPSession.xml")
    Catch ex As Exception
      Language.TPMessageBox(Language.DISPLAYTEXT("ChgStepNoData"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      Exit Sub
    End Try

    ' A session with no questions element, or with a count attribute of 0 or less, has nothing to
    ' report and stops with the no-data message.
    If xmlReport.SelectSingleNode("session").SelectSingleNode("questions") Is Nothing OrElse xmlReport.SelectSingleNode("session").SelectSingleNode("questions").Attributes("count").Value <= 0 Then
      Language.TPMessageBox(Language.DISPLAYTEXT("ChgStepNoData"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      Exit Sub
    End If

    'See if there is a session to open
    If IO.File.Exists(sCurReport & "\TPSession.xml") = False Then
      Language.TPMessageBox(Language.DISPLAYTEXT("ChgStepNoData"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      Exit Sub
    End If
    ' Conversion works on the working folder before any report reads it; m_b2006BackupCreated,
    ' tested at the end, decides whether the user is told about a saved copy.
    ConvertTPSessionTo2008Format(sCurReport)
    'Need to make sure that the Bundle temp directory is empty
    'before any bundles are created.
    DeleteBundleFiles()
    mnuItemSelNewSess.Enabled = False

    m_iReportBundNum = 0

    Me.ReportTree.Enabled = False
    ChkPrintPageBreaks.Enabled = False
    chkAnsLetters.Enabled = False

    ' Only nodes one level below the bundles are collected, so a checked bundle node adds no
    ' report of its own, only its checked leaves do.
    If bDblClick = False Then
      'Go ahead and create the array of Leaf Names
      For Each Bundle In ReportTree.Nodes
        For Each Leaf In Bundle.Nodes
          If Leaf.Checked = True Then
            aLeafNames.Add(Leaf.Tag)
            aBundleNames.Add(Leaf.Text)
          End If
        Next
      Next
    Else
      aLeafNames.Add(LeafNode.Tag)
      aBundleNames.Add(LeafNode.Text)
    End If

    bMultiChecked = False
    Try
      For iCurBundle = 0 To aLeafNames.Count - 1
        ' Cancellation is checked before each leaf, so a cancel during a report stops the run
        ' before the next one starts.
        If m_bCancelBundle Then
          m_bALeafChecked = False
          m_bOnHold = False
          Me.ReportTree.Enabled = True
          Me.ChkPrintPageBreaks.Enabled = True
          chkAnsLetters.Enabled = True
          Exit Sub
        End If
        ' The bundle decision is made once from the leaf count: three checked leaves give bBundle
        ' True for all three and m_iReportBundNum ends at 3, while one leaf gives False and the
        ' counter stays 0.
        If bMultiChecked = False Then
          If aLeafNames.Count > 1 Then
            bMultiChecked = True
            bBundle = True
          End If
        End If
        ReportSelection(aLeafNames(iCurBundle), sCurReport, bBundle)
        If bBundle Then m_iReportBundNum = m_iReportBundNum + 1
      Next

      mnuItemSelNewSess.Enabled = True
      ' A cancel that arrives during the last report skips MakeBundle and clears the partly
      ' written bundle files instead.
      If bBundle AndAlso Not m_bCancelBundle Then
        MakeBundle()
      Else
        DeleteBundleFiles()
      End If

    Catch ex As System.Exception
      Try
        ' GetBaseException unwraps inner exceptions first, so a COM error wrapped inside another
        ' exception still matches the code test.
        Dim COMException As New System.Runtime.InteropServices.COMException

        COMException = TryCast(ex.GetBaseException, System.Runtime.InteropServices.COMException)
        ' One specific COM error code gets the localized AddWorkbookError text. Any other error,
        ' COM or not, shows the full exception text.
        If COMException IsNot Nothing AndAlso COMException.ErrorCode = -2147319784 Then
          Language.TPMessageBox(Language.DISPLAYTEXT("AddWorkbookError"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
          Exit Try
        End If
        Language.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

      Catch exInner As Exception
        Exit Try

      End Try

    End Try

    mnuItemSelNewSess.Enabled = True
    aLeafNames = Nothing
    aBundleNames = Nothing
    m_bALeafChecked = False
    m_bOnHold = False

    Me.ReportTree.Enabled = True
    Me.ChkPrintPageBreaks.Enabled = True
    chkAnsLetters.Enabled = True

    'If a Session was upconverted from 2006 then 
    '  let the User know where he can find the converted session.
    If m_b2006BackupCreated Then
      Language.TPMessageBox(Language.DISPLAYTEXT("Backup2006Msg"), Language.DISPLAYTEXT("Backup2006Title"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      ' After such a conversion the list is refilled and the entry named m_sSessionName is
      ' selected again.
      FillSessions()
      For iCurBundle = 0 To SessionView.Items.Count - 1 Step 1
        If SessionView.Items(iCurBundle).Text = m_sSessionName Then
          SessionView.Items(iCurBundle).Selected = True
          Exit For
        End If

      Next
      m_b2006BackupCreated = False
    End If
#End Region

  End Sub

  ''' <summary>
  ''' Maps a leaf key, the node Name given in FillReportTree, to its report builder; a key with no
  ''' case does nothing. Several keys share one builder with different flags: nPartRes, nPartResC-I,
  ''' nPartResRatio and nPartResPts differ only in their Boolean arguments. Keys must match
  ''' FillReportTree and ReportTree_AfterSelect exactly, character for character.
  ''' </summary>
  Public Sub ReportSelection(ByVal LeafName As String, ByVal sCurReport As String, ByVal bBundle As Boolean)
#Region "FocusAnyway"
    Select Case LeafName
      Case "nScoreDist" : ExcelScoringDistribution(sCurReport, bBundle)
      Case "nResQues" : ExcelResByQues(sCurReport, bBundle)
      Case "nResQuesChart" : ExcelResByQuesChart(sCurReport, bBundle)
      Case "nRankSum" : ExcelRanking(sCurReport, bBundle)
      Case "nM2MRes" : ExcelM2M(sCurReport, bBundle)
      Case "nDemoComp" : ExcelCrosstab(sCurReport, bBundle)
      Case "nGraphComp" : ExcelCrosstabChart(sCurReport, bBundle)
      Case "nPListXL" : ExcelPartList(sCurReport, bBundle)
      Case "nPartRes" : ExcelPartResults(sCurReport, False, False, False, bBundle)
      Case "nResPartADet" : ExcelResByPartAnswerDetail(sCurReport, bBundle)
      Case "nResPartRDet" : ExcelResByPartResponseDetail(False, sCurReport, bBundle)
      Case "nResPartSDet" : ExcelResByPartResponseDetail(True, sCurReport, bBundle)
      Case "nPartResC-I" : ExcelPartResults(sCurReport, True, False, False, bBundle)
      Case "nPartResRatio" : ExcelPartResults(sCurReport, True, False, True, bBundle)
      Case "nPartResPts" : ExcelPartResults(sCurReport, True, True, False, bBundle)
      Case "nRespDataExp" : ExcelRespData(sCurReport, bBundle)
      Case "nResPart" : ExcelResByPart(sCurReport, bBundle)
      Case "nPartQC" : ExcelPartQC(sCurReport, bBundle)
      Case "nResGrp" : ExcelResultsByGroup(sCurReport, bBundle)
      Case "nOAllStds" : ExcelOverallStandards(sCurReport, bBundle)
      Case "nIndStds" : ExcelIndividualStandards(sCurReport, bBundle)
      Case "nGrpStds" : ExcelGroupStandards(sCurReport, bBundle)
      Case "nIndScor" : ExcelSelfAssessmentScoring(sCurReport, bBundle)
      Case "nAttend" : ExcelAttendance(sCurReport, bBundle)
      Case "nTeamPts" : ExcelTeamScoring(sCurReport, bBundle)
      Case "nStats" : ExcelScoringStatistics(sCurReport, bBundle)
      ' The percentile reports read txtPercentiles as it stands when the run reaches them.
      Case "nPercentilePerc" : ExcelPercentile(sCurReport, txtPercentiles.Text, False, bBundle)
      Case "nPercentilePts" : ExcelPercentile(sCurReport, txtPercentiles.Text, True, bBundle)
      Case "nCompLinks" : ExcelCompLinks(sCurReport, bBundle)
      Case "nIndexes" : ExcelIndexesReport(sCurReport, bBundle)
    End Select
#End Region
  End Sub

  ''' <summary>
  ''' A repeat click on the same column flips m_iSortOrder between 1 and 2, and a new column starts
  ''' at 1. ColType 1 only assigns a MyComparer, 2 also sets Sorting and calls Sort, and 3 changes
  ''' nothing. The entry whose text equals the localized current-session label is then moved back to
  ''' index 0, and the first item is selected.
  ''' </summary>
  Private Sub ListViewSort(ByRef CurView As ListView, ByVal Index As Integer, ByVal ColType As Integer)
#Region "ListViewSort2"
    Dim iCntr As Integer

    Dim CurItem As ListViewItem
    Dim CurIndex As Integer

    If m_iLastColClicked <> Index Then
      m_iLastColClicked = Index
      m_iSortOrder = 1
    Else
      If m_iSortOrder = 1 Then
        m_iSortOrder = 2
      Else
        m_iSortOrder = 1
      End If
    End If

    Select Case ColType
      Case 1
        CurView.ListViewItemSorter = New MyComparer(Index, m_iSortOrder, 1)
      Case 2
        CurView.ListViewItemSorter = New MyComparer(Index, m_iSortOrder, 2)
        Select Case m_iSortOrder
          Case 1
            CurView.Sorting = Windows.Forms.SortOrder.Descending
          Case 2
            CurView.Sorting = Windows.Forms.SortOrder.Ascending
        End Select
        CurView.Sort()

      Case 3
        'Ranks
    End Select

    'Always put the current session at the top of the list.
    For iCntr = 0 To CurView.Items.Count - 1 Step 1
      ' Index 0 is skipped, so CurIndex stays 0 when the entry is already first or absent, and no
      ' move happens.
      If CurView.Items(iCntr).Text = Language.DISPLAYTEXT("CurSess") AndAlso iCntr <> 0 Then
        CurItem = CurView.Items(iCntr)
        CurIndex = iCntr
        Exit For
      End If
    Next

    If CurIndex <> 0 Then
      CurView.ListViewItemSorter = Nothing 'needed to insert it into the list otherwise it causes an error
      ' The same ListViewItem object is removed before it is inserted, because an item can belong
      ' to only one list at a time.
      CurView.Items(CurIndex).Remove()
      CurView.Items.Insert(0, CurItem)
    End If

    ' Items(0) needs a non-empty list; both column-click handlers call this only when the list has
    ' items.
    CurView.Items.Item(0).Selected = True
    FillSessionsDropDown()
#End Region
  End Sub

  Private Sub SessionView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles SessionView.ColumnClick
    ' Change the sort type...
#Region "Event SessionView_ColumnClick2"
    Dim iType As Integer

    If SessionView.Items.Count > 0 Then
      ' The drop-down is cleared here and rebuilt by ListViewSort through FillSessionsDropDown, so
      ' entry indexes (their Tag) follow the new item order.
      mnuItemSelNewSess.DropDownItems.Clear()
      ' Column 0 holds the name and uses comparer type 1; column 1 holds the date text and uses
      ' type 2; any other column falls back to type 1.
      Select Case e.Column
        Case 0
          iType = 1
        Case 1
          iType = 2
        Case Else
          iType = 1
      End Select
      Call ListViewSort(Me.SessionView, e.Column, iType)
    End If
#End Region
  End Sub

  ''' <summary>
  ''' Handled on Click, not CheckedChanged: the backup list and its clear button are shown, the
  ''' backup folder is listed and its first item is selected.
  ''' </summary>
  Private Sub optBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackup.Click
    If optBackup.Checked = True Then
      BackupView.Visible = True
      SessionView.Visible = False
      BtnClearBkUpSession.Visible = True
      FillSessions()
      BackupView.Focus()
      If BackupView.Items.Count > 0 Then BackupView.Items(0).Selected = True
    End If
    FillSessionsDropDown()
  End Sub

  Private Sub BackupView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles BackupView.ColumnClick
    ' Change the sort type...
#Region "Event BackupView_ColumnClick2"
    Dim iType As Integer

    If BackupView.Items.Count > 0 Then
      Select Case e.Column
        Case 0
          iType = 1
        Case 1
          iType = 2
        Case Else
          iType = 1
      End Select
      Call ListViewSort(Me.BackupView, e.Column, iType)
    End If
#End Region
  End Sub

  ''' <summary>
  ''' Appends the current month-day-year and hour.minute.second without zero padding, so names from
  ''' different seconds differ. For example, month 3 and day 7 give "3-7-" followed by the year, and
  ''' a time of 9:05:03 gives "9.5.3".
  ''' </summary>
  Private Function CreateSessionName(ByVal CurName As String) As String
#Region "Private Function CreateSessionName2"
#Region "Variable Declarations"
    'Moved this from the message Box function.  Basically if someone 
    'uses the same name to save a session. . .It Won't overwrite 
    'session already saved
    Dim sDate As String
    Dim sTimeOfDay As String

#End Region

    sDate = Now.Month & "-" & Now.Day & "-" & Now.Year
    sTimeOfDay = Now.Hour & "." & Now.Minute & "." & Now.Second
    Return CurName & " " & sDate & " " & sTimeOfDay
#End Region
  End Function

  ''' <summary>
  ''' Creates a new archive at m_sMSaveName holding everything under NewPath, with subfolders
  ''' included because of the True argument.
  ''' </summary>
  Public Sub SaveSession(ByVal NewPath As String)
#Region "Save Session"
#Region "Variable Declarations"

    Dim Zipper As New Chilkat.Zip
#End Region

    Zipper.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
    Zipper.NewZip(m_sMSaveName)
    Zipper.AppendFiles(NewPath & "\*", True)
    Zipper.WriteZipAndClose()

    Zipper = Nothing

#End Region
  End Sub

#End Region
#End Region

  ' Init values that will be used commonly throughout the Program
  Public Sub InitValues()

#Region "InitValues2"
    ' Clears any cancel left over from an earlier run.
    m_bCancelBundle = False
    Try
      'SET THE HEADER VALUES
      ' HeaderDef is a dictionary type object that is used to determine 
      ' which prewritten ID string was used to flag this header.
      If m_oHeaderDefs.Count = 0 Then
        'Load the collection of master datatypes
        m_oHeaderDefs.Add("firstname", Language.DISPLAYTEXT("First Name"))
        ' Filled only while the collection is empty, so repeated calls do not add the same keys
        ' again. Both "id" and "studentid" map to the same localized label. An exception part way
        ' through leaves a partial collection and is ignored by the empty Catch.
        m_oHeaderDefs.Add("lastname", Language.DISPLAYTEXT("Last Name"))
        m_oHeaderDefs.Add("weight", Language.DISPLAYTEXT("Voting Weight"))
        m_oHeaderDefs.Add("company", Language.DISPLAYTEXT("Company"))
        m_oHeaderDefs.Add("title", Language.DISPLAYTEXT("Title"))
        m_oHeaderDefs.Add("address1", Language.DISPLAYTEXT("Address 1"))
        m_oHeaderDefs.Add("address2", Language.DISPLAYTEXT("Address 2"))
        m_oHeaderDefs.Add("city", Language.DISPLAYTEXT("City"))
        m_oHeaderDefs.Add("stateprovince", Language.DISPLAYTEXT("State/Province"))
        m_oHeaderDefs.Add("zippostalcode", Language.DISPLAYTEXT("Zip/Postal Code"))
        m_oHeaderDefs.Add("country", Language.DISPLAYTEXT("Country"))
        m_oHeaderDefs.Add("phone", Language.DISPLAYTEXT("Phone"))
        m_oHeaderDefs.Add("mobile", Language.DISPLAYTEXT("Mobile"))
        m_oHeaderDefs.Add("fax", Language.DISPLAYTEXT("Fax"))
        m_oHeaderDefs.Add("email", Language.DISPLAYTEXT("Email"))
        m_oHeaderDefs.Add("department", Language.DISPLAYTEXT("Department"))
        m_oHeaderDefs.Add("id", Language.DISPLAYTEXT("Student ID"))
        m_oHeaderDefs.Add("initialpoints", Language.DISPLAYTEXT("Initial Points"))
        m_oHeaderDefs.Add("userdata", Language.DISPLAYTEXT("User ID"))
        m_oHeaderDefs.Add("studentid", Language.DISPLAYTEXT("Student ID"))
      End If

    Catch ex As Exception

    End Try
#End Region

  End Sub

  Private Sub ToolBar5_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar5.ButtonClick
#Region "ToolBar5_ButtonClick"

    ' Button index 0 opens sessions and index 1 deletes; delete is refused while m_bOnHold is set.
    ' The F7 and Delete shortcuts reach this handler with synthetic arguments.
    Select Case ToolBar5.Buttons.IndexOf(e.Button)
      Case 0 'Open Session
        ' Pauses 200 ms before the open dialog is shown.
        Thread.Sleep(200)
        LoadSession()
        FillSessionsDropDown()

      Case 1 'Delete Selected backup
        If m_bOnHold Then Exit Sub
        DeleteSession()
        FillSessionsDropDown()
    End Select

#End Region
  End Sub

  ''' <summary>
  ''' Asks for confirmation and then sends each selected archive to the recycle bin through Recycle,
  ''' refilling the list afterwards. The folder is chosen from the option buttons, while CopySession
  ''' and FillSessions use BackupView visibility; the two agree because the option handlers switch
  ''' visibility together with the buttons.
  ''' </summary>
  Public Sub DeleteSession()
#Region "DeleteSession2"
    Dim iCntr As Integer
    Dim CurView As ListView
    Dim sSessionName As String
    Dim sMyDocs As String

    If optSessions.Checked = True Then
      CurView = SessionView
      sMyDocs = m_sMyDocs & "\Sessions"
    Else
      CurView = BackupView
      sMyDocs = m_sMyDocs & "\Sessions\Backup"
    End If
    System.Windows.Forms.Application.DoEvents()
    Thread.Sleep(200)
    If CurView.SelectedItems.Count = 0 Then
      Language.TPMessageBox(Language.DISPLAYTEXT("DelSessNoSess"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      Exit Sub
    End If

    If CurView.SelectedItems IsNot Nothing Then
      If m_bInDelete = True Then
        Beep()
        Exit Sub
      End If
      If Language.TPMessageBox(Language.DISPLAYTEXT("DelSessRUSure"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.No Then
        Exit Sub
      End If
      ' The red current-session entry has the localized label as its text; a file of that name
      ' with .tpz normally does not exist, so the Exists test skips it.
      m_bInDelete = True
      For iCntr = 0 To CurView.SelectedItems.Count - 1 Step 1
        sSessionName = CurView.SelectedItems(iCntr).Text & ".tpz"
        If File.Exists(sMyDocs & "\" & sSessionName) Then
          Recycle(sMyDocs & "\" & sSessionName)
        End If
      Next
      System.Windows.Forms.Application.DoEvents()
      FillSessions()
      m_bInDelete = False
    End If
#End Region
  End Sub

  ''' <summary>
  ''' Removes every backed-up session file for good, after the user agrees, and refills the list.
  ''' </summary>
  Private Sub BtnClearBkUpSession_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    ' Refused while a load or report run holds m_bOnHold. The default button is No, and confirmed
    ' files are deleted outright with File.Delete rather than recycled; only *.tpz files in
    ' Sessions\Backup are removed.
    If m_bOnHold Then Exit Sub
    If Language.TPMessageBox(Language.DISPLAYTEXT("BtnClrBkUpPermanent"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
      Exit Sub
    End If
    For Each sFile As String In Directory.GetFiles(m_sMyDocs & "\Sessions\Backup", "*.tpz")
      File.Delete(sFile)
    Next
    ' The button is visible only in backup mode, so this refill lists the now empty backup folder.
    FillSessions()
  End Sub

  Private Sub EnableSessionsTabControls(ByVal Enable As Boolean)
    ' Only the list currently shown is toggled; the hidden list keeps its state, and because both
    ' option buttons are disabled too, the user cannot switch lists during a run.
    If Enable Then
      If optSessions.Checked = True Then
        SessionView.Enabled = True
      Else
        BackupView.Enabled = True
      End If
      ToolBar5.Enabled = True
      optSessions.Enabled = True
      optBackup.Enabled = True
    Else
      If optSessions.Checked Then
        SessionView.Enabled = False
      Else
        BackupView.Enabled = False
      End If
      ToolBar5.Enabled = False
      optSessions.Enabled = False
      optBackup.Enabled = False
    End If
  End Sub

  Private Sub BtnGenReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGenReport.Click
    ' This routine is a MultiPurpose Control on the screen.
    ' BtnGenReport.Text = "Gen Rep"
    '   This is the default that allows you to start bundle the selected
    '   checked reports.
    '
    ' BtnGenReport.Text = "Cancel"
    '   Cancel report Generation

#Region "BtnGenReport_Click2"

    ' The caption is the state: the localized BtnGenReport text means idle and any other caption
    ' means a run is in progress, so every caption change must use those same DISPLAYTEXT keys.
    System.Windows.Forms.Application.DoEvents()
    Thread.Sleep(200)

    'If the Gen Report button is selected
    If BtnGenReport.Text = Language.DISPLAYTEXT("BtnGenReport") Then
      If optSessions.Checked Then
        ' Exactly one session must be selected in the visible list; zero or several show the
        ' select-session message.
        If SessionView.SelectedItems.Count <> 1 Then
          MsgBox(Language.DISPLAYTEXT("ChgStepSelSess"), MsgBoxStyle.Information, "TurningPoint")
          Exit Sub
        End If
      Else
        If BackupView.SelectedItems.Count <> 1 Then
          MsgBox(Language.DISPLAYTEXT("ChgStepSelSess"), MsgBoxStyle.Information, "TurningPoint")
          Exit Sub
        End If
      End If

      BtnGenReport.Text = Language.DISPLAYTEXT("GenRepCanc")
      m_bCancelBundle = False
      m_bOnHold = True
      m_bCancelBundle = False
      m_bCancelReport = False
      EnableSessionsTabControls(False)
      PBar.Visible = True
      ' GenerateReport runs on the UI thread, so the Cancel branch below can run only when a
      ' report builder lets window messages through during the run.
      GenerateReport()
      System.Windows.Forms.Application.DoEvents()

      m_bOnHold = False
      PBar.Visible = False
      BtnGenReport.Text = Language.DISPLAYTEXT("BtnGenReport")

      EnableSessionsTabControls(True)
    Else
      'User wants to CANCEL the report generation.
      m_bCancelBundle = True
      ' Cancel sets both cancel flags: m_bCancelBundle is checked between leaves, and
      ' m_bCancelReport is the flag closing the form also sets.
      m_bCancelReport = True
      m_bOnHold = False
      PBar.Visible = False
      EnableSessionsTabControls(True)
      mnuItemSelNewSess.Enabled = True
      BtnGenReport.Text = Language.DISPLAYTEXT("BtnGenReport")
    End If

#End Region

  End Sub

  Private Sub tmrCmdLine_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCmdLine.Tick

  End Sub

  ''' <summary>
  ''' Finds the first process whose main window title contains the localized report title, ignoring
  ''' case. If none is found it returns and startup continues; otherwise it restores and focuses
  ''' that window and End terminates this process.
  ''' </summary>
  Private Sub ActivatePrevInstance()
#Region "Private Sub ActivatePrevInstance2"
#Region "Variable Declarations"
    Dim proc_ As New Process
    Dim processes_ As Process()
    Dim hWndPrevInstance As Long
    Dim iSts As Long 'API return Values
#End Region

    processes_ = Process.GetProcesses
    For Each proc_ In processes_
      If UCase(proc_.MainWindowTitle).Contains(UCase(Language.DISPLAYTEXT("tabReports").ToString)) Then
        hWndPrevInstance = proc_.MainWindowHandle.ToInt32
        Exit For
      End If
    Next proc_
    If hWndPrevInstance = 0 Then Exit Sub
    iSts = OpenIcon(New IntPtr(hWndPrevInstance))
    iSts = SetForegroundWindow(New IntPtr(hWndPrevInstance))

    End 'This is the only exit!
#End Region
  End Sub

  Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit3.Click
    Me.Close()
  End Sub

#Region "End Form Loading"
#Region "Localization Language"

#Region "Langauge and Text"

  ''' <summary>
  ''' Language.InitLanguage runs before every DISPLAYTEXT lookup here. Only the controls directly in
  ''' Me.Controls are passed to SetCtlTexts, and chkShowTimesPResults copies chkShowTimes' text so
  ''' both options show the same label.
  ''' </summary>
  Private Sub SetText()
    Dim objControl As New Object
    Language.InitLanguage()
    SetForeignLanguage()

    For Each objControl In Me.Controls
      Language.SetCtlTexts(objControl)
    Next

    Language.SetMenuTexts()

    ColumnHeader3.Text = Language.DISPLAYTEXT("ColumnHeader3")
    ColumnHeader4.Text = Language.DISPLAYTEXT("ColumnHeader4")
    lblRefresh.Text = Language.DISPLAYTEXT("SessViewF5Key")
    Me.Text = Language.DISPLAYTEXT("tabReports")
    Me.chkShowTimesPResults.Text = Me.chkShowTimes.Text

    Label10.Font = New Font("Tahoma", 14.25, FontStyle.Regular, GraphicsUnit.Point, 0)

  End Sub
  ''' <summary>
  ''' French, Dutch and Russian get a 7-point bold Tahoma on the two labels; every other language
  ''' keeps the designer font.
  ''' </summary>
  Public Sub SetForeignLanguage()

    'Check for Select languages and resize the appropriate form elements
    Select Case m_eLangSelection
      Case LangSelection.French, LangSelection.Dutch, LangSelection.Russian  'May also want to add other Cyrillic languages here.
        lblCategoryTitle.Font = New Font("Tahoma", 7, System.Drawing.FontStyle.Bold)
        lblPercentiles.Font = New Font("Tahoma", 7, System.Drawing.FontStyle.Bold)
    End Select
  End Sub

#End Region

#End Region
#End Region
#Region "Treeview Functions and Subs"

  Private Sub AddRemoveTreeNodes(ByVal App As Integer)

  End Sub

  ''' <summary>
  ''' Rebuilds the tree from scratch, which clears all checks. Each node's key doubles as its Tag,
  ''' which GenerateReport passes to ReportSelection and ReportTree_AfterSelect matches by Name.
  ''' Bundles use image 1 and leaves use image 3. App removes leaves: graded, score-detail,
  ''' standards and competitive-scoring reports need the first or second Applications member, and
  ''' comp links, M2M, ranking, group, statistics and team points need the first.
  ''' </summary>
  Private Sub FillReportTree(ByVal App As Integer)
#Region "FillReportTree2"
#Region "Variable DECLARATIONS"
    Dim BundNode As TreeNode
    Dim LeafNode As TreeNode
    Dim TreeView1 As TreeView
    TreeView1 = Me.ReportTree
#End Region

    TreeView1.Nodes.Clear()
    lblViewDesc.Text = Language.DISPLAYTEXT("TViewlblDescriptions")
    lblCats.Text = Language.DISPLAYTEXT("TViewlblCats")
    lblDescription.Text = Language.DISPLAYTEXT("TViewDefaultDesc")

    With TreeView1
      .BeginUpdate()
#Region "Bundle 1 Horizontal: Questions Reports"
      'Add the 1st bundle
      BundNode = .Nodes.Add("nResQuesReps", Language.DISPLAYTEXT("TViewnResQuesReps"))
      With BundNode
        .Tag = .Name
        .ImageIndex = 1
        .SelectedImageIndex = 1

        'Add each report leaf underneath
        LeafNode = .Nodes.Add("nResQuesChart", Language.DISPLAYTEXT("ResByQuesChart"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With

        LeafNode = .Nodes.Add("nResQues", Language.DISPLAYTEXT("ResByQues"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
      End With
#End Region
#Region "Bundle 1 Horizontal: Demographic Reports"
      'Add the 2nd bundle
      BundNode = .Nodes.Add("nDemoReps", Language.DISPLAYTEXT("TViewnDemoReps"))
      With BundNode
        .Tag = .Name
        .ImageIndex = 1
        .SelectedImageIndex = 1
        LeafNode = .Nodes.Add("nDemoComp", Language.DISPLAYTEXT("DemoComp"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
        LeafNode = .Nodes.Add("nGraphComp", Language.DISPLAYTEXT("GraphComp"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
      End With
#End Region
#Region "Bundle 3 Horizontal: Participant Response Berundls"
      'Add the participant results bundle
      BundNode = .Nodes.Add("nPartResReps", Language.DISPLAYTEXT("TViewnPartResReps"))
      With BundNode
        .Tag = .Name
        .NodeFont = New Font(Me.ReportTree.Font, FontStyle.Italic)
        .ImageIndex = 1
        .SelectedImageIndex = 1

        ' All Responses is the last report (response has the most columns)
        If App = Applications.TurningPoint OrElse App = Applications.TestingPoint Then
          LeafNode = .Nodes.Add("nPartResC-I", Language.DISPLAYTEXT("GradedPartResCorInc"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With

          LeafNode = .Nodes.Add("nPartResPts", Language.DISPLAYTEXT("GradedPartResPtVals"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With

          LeafNode = .Nodes.Add("nPartResRatio", Language.DISPLAYTEXT("GradedPartResRatio"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End If

        LeafNode = .Nodes.Add("nPartRes", Language.DISPLAYTEXT("PartRes"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With

      End With
#End Region
#Region "Bundle 4 Horizontal: Response By Part Bundles"
      'Add the response by participant bundle

      BundNode = .Nodes.Add("nResPartReps", Language.DISPLAYTEXT("TViewnResPartReps"))
      With BundNode
        .Tag = .Name
        .ImageIndex = 1
        .NodeFont = New Font(Me.ReportTree.Font, FontStyle.Italic)
        .SelectedImageIndex = 1

        LeafNode = .Nodes.Add("nResPart", Language.DISPLAYTEXT("ResByPart"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
        LeafNode = .Nodes.Add("nResPartADet", Language.DISPLAYTEXT("ResByPartDet"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
        LeafNode = .Nodes.Add("nResPartRDet", Language.DISPLAYTEXT("ResByPartRespDet"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
        If App = Applications.TurningPoint OrElse App = Applications.TestingPoint Then
          LeafNode = .Nodes.Add("nResPartSDet", Language.DISPLAYTEXT("ResByPartScoreDet"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End If
      End With
#End Region
#Region "Bundle 5 Horizontal: Standards Berundls"
      'Add the standards bundle
      If App = Applications.TurningPoint OrElse App = Applications.TestingPoint Then
        BundNode = .Nodes.Add("nStdReps", Language.DISPLAYTEXT("TViewnStdReps"))
        With BundNode
          .Tag = .Name
          .ImageIndex = 1
          .SelectedImageIndex = 1
          ' Group standards appear only for the first Applications member, inside a bundle that
          ' the second member also gets.
          If App = Applications.TurningPoint Then

            LeafNode = .Nodes.Add("nGrpStds", Language.DISPLAYTEXT("GrpStds"))
            With LeafNode
              .Tag = .Name
              .ImageIndex = 3
              .SelectedImageIndex = 3
            End With
          End If
          LeafNode = .Nodes.Add("nIndStds", Language.DISPLAYTEXT("IndivStds"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
          LeafNode = .Nodes.Add("nOAllStds", Language.DISPLAYTEXT("OverallStds"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End With

        'Add the competitive scoring bundle
        BundNode = .Nodes.Add("nCompScoringReps", Language.DISPLAYTEXT("TViewnCompScoringReps"))
        With BundNode
          .Tag = .Name
          .ImageIndex = 1
          .SelectedImageIndex = 1
          LeafNode = .Nodes.Add("nIndScor", Language.DISPLAYTEXT("IndivScoring"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With

          LeafNode = .Nodes.Add("nScoreDist", Language.DISPLAYTEXT("ScoringDist"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End With
      End If
#End Region
#Region "Bundle 6 Horizontal: Percentiles Bundles"
      'Bundle 6: Percentile
      BundNode = .Nodes.Add("nPercentileReps", Language.DISPLAYTEXT("TViewPercentileReps"))
      With BundNode
        .Tag = .Name
        .NodeFont = New Font(Me.ReportTree.Font, FontStyle.Italic)
        .ImageIndex = 1
        .SelectedImageIndex = 1

        LeafNode = .Nodes.Add("nPercentilePerc", Language.DISPLAYTEXT("PercentilesPerc"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With

        LeafNode = .Nodes.Add("nPercentilePts", Language.DISPLAYTEXT("PercentilesPts"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
      End With
#End Region
#Region "Bundle 8 Horizontal: Other Reps"
      'Bundle 8: Other Leaves
      BundNode = .Nodes.Add("nOtherReps", Language.DISPLAYTEXT("TViewnOtherReps"))
      With BundNode
        .Tag = .Name
        .ImageIndex = 1
        .SelectedImageIndex = 1

        LeafNode = .Nodes.Add("nAttend", Language.DISPLAYTEXT("Attendance"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
        If App = Applications.TurningPoint Then
          LeafNode = .Nodes.Add("nCompLinks", Language.DISPLAYTEXT("CompLinks"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End If
        LeafNode = .Nodes.Add("nIndexes", Language.DISPLAYTEXT("IndexesRep"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
        If App = Applications.TurningPoint Then 'M2MRes
          LeafNode = .Nodes.Add("nM2MRes", Language.DISPLAYTEXT("M2MRes"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End If

        LeafNode = .Nodes.Add("nPListXL", Language.DISPLAYTEXT("PartList"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With
        ' Question comments are left out only for the second Applications member.
        If App <> Applications.TestingPoint Then
          LeafNode = .Nodes.Add("nPartQC", Language.DISPLAYTEXT("PartQuesComm"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End If
        LeafNode = .Nodes.Add("nRespDataExp", Language.DISPLAYTEXT("RespDataExp"))
        With LeafNode
          .Tag = .Name
          .ImageIndex = 3
          .SelectedImageIndex = 3
        End With

        ' Both conditions exclude the second and third members, so ranking, group results,
        ' statistics and team points are built only for the first.
        If App <> Applications.TurningPointAnywhere AndAlso App <> Applications.TestingPoint Then
          LeafNode = .Nodes.Add("nRankSum", Language.DISPLAYTEXT("RankSum"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With

          LeafNode = .Nodes.Add("nResGrp", Language.DISPLAYTEXT("ResByGrp"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With

          LeafNode = .Nodes.Add("nStats", Language.DISPLAYTEXT("Stats"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With

          LeafNode = .Nodes.Add("nTeamPts", Language.DISPLAYTEXT("TeamScoringPts"))
          With LeafNode
            .Tag = .Name
            .ImageIndex = 3
            .SelectedImageIndex = 3
          End With
        End If

      End With
#End Region
      .EndUpdate()
    End With 'TreeView
    LeafNode = Nothing
    BundNode = Nothing
    TreeView1 = Nothing
#End Region
  End Sub

  ''' <summary>
  ''' Adds one menu entry per item of the visible list, with Name set to the item text and Tag set
  ''' to its index, so entries can be found either way. The entry of the selected item gets the
  ''' italic font, and its index is stored in m_iSelectedSessionIndex.
  ''' </summary>
  Public Sub FillSessionsDropDown()
#Region "Private Sub FillSessionsDropDown2"
#Region "Variable Declarations"
    Dim iCntr As Integer
    Dim mnu As New ToolStripMenuItem
    Dim View As ListView
    Dim sep1 As New ToolStripSeparator

#End Region

    If optBackup.Checked = True Then
      View = BackupView
    Else
      View = SessionView
    End If

    With mnuItemSelNewSess
      .DropDown.Items.Clear()
      'Load the control with new dropdown items
      For iCntr = 0 To View.Items.Count - 1 Step 1
        mnu = New ToolStripMenuItem
        mnu.Text = View.Items.Item(iCntr).Text
        mnu.Name = mnu.Text
        mnu.Tag = iCntr
        mnu.ToolTipText = Language.DISPLAYTEXT("mnuItemSelAnotherSessToolTipTxt")
        ' The current-session entry turns red only when the first item's text contains no colon;
        ' the loop body runs only when the list has items, so Items(0) exists here.
        If mnu.Name = Language.DISPLAYTEXT("CurSess") And View.Items(0).SubItems(0).Text.Contains(":") = False Then mnu.ForeColor = System.Drawing.Color.Red
        If View.Items(iCntr).Selected = True Then
          mnu.Font = DropDownItemSelectedFont
          m_iSelectedSessionIndex = iCntr
        End If
        .DropDownItems.Add(mnu)
      Next
    End With
#End Region
  End Sub

#Region "Bundle Node Handling when clicked."

  ''' <summary>
  ''' Checking or unchecking a bundle node gives all its leaves the same state, while m_bChecked
  ''' stops the nested AfterCheck events from cascading. A leaf check does not update its bundle.
  ''' Page-break visibility and Generate enablement are refreshed once, at the end of the outer
  ''' event.
  ''' </summary>
  Private Sub ReportTree_AfterCheck(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportTree.AfterCheck

    'This handler deals with the ability of a bundle node
    'to check all of its leaves if the bundle is checked/unchecked

    If m_bChecked = True Then Exit Sub
    If e.Node.Parent Is Nothing Then
      m_bChecked = True
      Me.CheckChildren(e.Node)
      If e.Node.Checked Then
        ' Selecting a freshly checked bundle raises AfterSelect, which shows that category's
        ' options.
        ReportTree.SelectedNode = e.Node
      End If
    End If
    ' Cleared in every case so that the next user click is handled normally.
    m_bChecked = False

    ChkInsertPageBreaks()
    'Only allow user to generate report if atleast one node is checked.
    BtnGenReport.Enabled = AnyNodesChecked()
  End Sub

  ''' <summary>
  ''' Reaches only one level down, which is enough because the tree has only bundles and leaves.
  ''' </summary>
  Private Sub CheckChildren(ByRef Branch As TreeNode)
#Region "Private Sub CheckChildren2"
    Dim LeafNode As TreeNode


    For Each LeafNode In Branch.Nodes
      LeafNode.Checked = Branch.Checked
    Next
#End Region
  End Sub

  ''' <summary>
  ''' Only second-level nodes count, so a checked bundle with no leaves does not enable the Generate
  ''' button.
  ''' </summary>
  Private Function AnyNodesChecked() As Boolean
#Region "Private Function AnyNodesChecked"
#Region "Variable Declarations"
    Dim iCntr_1 As Integer
    Dim iCntr_2 As Integer
#End Region

    For iCntr_1 = 0 To Me.ReportTree.Nodes.Count - 1
      For iCntr_2 = 0 To Me.ReportTree.Nodes(iCntr_1).Nodes.Count - 1 Step 1
        'Check the checked state of each node.
        If Me.ReportTree.Nodes(iCntr_1).Nodes(iCntr_2).Checked = True Then
          Return True
        End If
      Next
    Next
    Return False
#End Region
  End Function

#End Region

  ''' <summary>
  ''' For a leaf, shows the sample image and description for its key; a bundle gets the placeholder
  ''' and an empty description. The category, taken from the node or its parent, then decides which
  ''' options appear: the percentile box, show times, or autosize with exclude questions and show
  ''' times. Exceptions are swallowed, and page-break visibility is recomputed in every case.
  ''' </summary>
  Private Sub ReportTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportTree.AfterSelect

#Region "ReportTree_AfterSelect2"
    'Picturebox
    Dim Pic As PictureBox
    Pic = pbReportSample
    Try
      pbReportSample.SizeMode = PictureBoxSizeMode.StretchImage
      If e.Node.Parent Is Nothing Then
        Pic.Image = Pic.InitialImage
        lblDescription.Text = ""
      Else
        Select Case e.Node.Name
          Case "nCompLinks"
            Pic.Image = My.Resources.ReportSamples.CompLinksImg
            lblDescription.Text = Language.DISPLAYTEXT("CompLinksDesc")
          Case "nResQues"
            Pic.Image = My.Resources.ReportSamples.S3_RBQ
            lblDescription.Text = Language.DISPLAYTEXT("ResByQuesDesc")
          Case "nResQuesChart"
            Pic.Image = My.Resources.ReportSamples.S2_GRBQ
            lblDescription.Text = Language.DISPLAYTEXT("ResByQuesChartDesc")
          Case "nPartRes"
            Pic.Image = My.Resources.ReportSamples.S20_PR
            lblDescription.Text = Language.DISPLAYTEXT("PartResDesc")
          Case "nPartResC-I"
            Pic.Image = My.Resources.ReportSamples.S19_GPR
            lblDescription.Text = Language.DISPLAYTEXT("GradedPartResCorIncDesc")
          Case "nPartResPts"
            Pic.Image = My.Resources.ReportSamples.S19_GPR
            lblDescription.Text = Language.DISPLAYTEXT("GradedPartResPtValsDesc")
          Case "nResPart"
            Pic.Image = My.Resources.ReportSamples.S21_RBP
            lblDescription.Text = Language.DISPLAYTEXT("ResByPartDesc")
          Case "nResPartADet"
            Pic.Image = My.Resources.ReportSamples.S22_RBPAD
            lblDescription.Text = Language.DISPLAYTEXT("ResByPartDetDesc")
          Case "nResPartRDet"
            Pic.Image = My.Resources.ReportSamples.S23_RBPRD
            lblDescription.Text = Language.DISPLAYTEXT("ResByPartRespDetDesc")
          Case "nResPartSDet"
            Pic.Image = My.Resources.ReportSamples.ScoreDetail
            lblDescription.Text = Language.DISPLAYTEXT("ResByPartScoreDesc")
          Case "nDemoComp"
            Pic.Image = My.Resources.ReportSamples.S14_DC
            lblDescription.Text = Language.DISPLAYTEXT("DemoCompDesc")
          Case "nGraphComp"
            Pic.Image = My.Resources.ReportSamples.S18_GC
            lblDescription.Text = Language.DISPLAYTEXT("GraphCompDesc")
          Case "nIndStds"
            Pic.Image = My.Resources.ReportSamples.S7_IS
            lblDescription.Text = Language.DISPLAYTEXT("IndivStdsDesc")
          Case "nGrpStds"
            Pic.Image = My.Resources.ReportSamples.S6_GS
            lblDescription.Text = Language.DISPLAYTEXT("GrpStdsDesc")
          Case "nOAllStds"
            Pic.Image = My.Resources.ReportSamples.S8_OS
            lblDescription.Text = Language.DISPLAYTEXT("OverallStdsDesc")
          Case "nPListXL"
            Pic.Image = My.Resources.ReportSamples.S4_EPL
            lblDescription.Text = Language.DISPLAYTEXT("PartListEDesc")
          Case "nRespDataExp"
            Pic.Image = My.Resources.ReportSamples.S15_RDE
            lblDescription.Text = Language.DISPLAYTEXT("RespDataExpDesc")
          Case "nM2MRes"
            Pic.Image = My.Resources.ReportSamples.S11_M2MR
            lblDescription.Text = Language.DISPLAYTEXT("M2MResDesc")
          Case "nRankSum"
            Pic.Image = My.Resources.ReportSamples.S16_RS
            lblDescription.Text = Language.DISPLAYTEXT("RankSumDesc2")
          Case "nPartQC"
            Pic.Image = My.Resources.ReportSamples.S13_PQC
            lblDescription.Text = Language.DISPLAYTEXT("PartQuesCommDesc")
          Case "nResGrp"
            Pic.Image = My.Resources.ReportSamples.S17_RBG
            lblDescription.Text = Language.DISPLAYTEXT("ResByGrpDesc")
          Case "nAttend"
            Pic.Image = My.Resources.ReportSamples.S9_TAS
            lblDescription.Text = Language.DISPLAYTEXT("AttendanceDesc")
          Case "nIndScor"
            Pic.Image = My.Resources.ReportSamples.S10_IScore
            lblDescription.Text = Language.DISPLAYTEXT("IndivScoringDesc")
          Case "nScoreDist"
            Pic.Image = My.Resources.ReportSamples.ScoringDistribution
            lblDescription.Text = Language.DISPLAYTEXT("ScoringDistDesc")
          Case "nTeamPts"
            Pic.Image = My.Resources.ReportSamples.TeamScoringPoint
            lblDescription.Text = Language.DISPLAYTEXT("TeamScoringPtsDesc")
          Case "nPartResRatio"
            Pic.Image = My.Resources.ReportSamples.S19_GPR
            lblDescription.Text = Language.DISPLAYTEXT("GradedPartResRatioDesc")
          Case "nStats"
            Pic.Image = My.Resources.ReportSamples.Statistics
            lblDescription.Text = Language.DISPLAYTEXT("StatsDesc")
          Case "nPercentilePerc"
            Pic.Image = My.Resources.ReportSamples.PercentilesPercent
            lblDescription.Text = Language.DISPLAYTEXT("PercentileDesc")
          Case "nPercentilePts"
            Pic.Image = My.Resources.ReportSamples.PercentilesCount
            lblDescription.Text = Language.DISPLAYTEXT("PercentilePtsDesc")
          Case "nIndexes"
            Pic.Image = My.Resources.ReportSamples.Diff_Disc_Index
            lblDescription.Text = Language.DISPLAYTEXT("IndexesRepDesc")

        End Select
      End If

      ' Parent is tested for Nothing before Parent.Name is read, so the same test works for
      ' bundles and leaves alike.
      If e.Node.Name = "nPercentileReps" OrElse (Not e.Node.Parent() Is Nothing AndAlso e.Node.Parent.Name() = "nPercentileReps") Then
        If e.Node.Parent Is Nothing Then
          lblCategoryTitle.Text = e.Node.Text
        Else
          lblCategoryTitle.Text = e.Node.Parent.Text
        End If
        lblPercentiles.Visible = True

        txtPercentiles.Visible = True
        chkAutosize.Visible = False
        chkExcludeTeamDetail.Visible = False
        chkExcludeQues.Visible = False
        chkShowTimesPResults.Visible = False
        chkShowTimes.Visible = False

      ElseIf e.Node.Name = "nResPartReps" OrElse (Not e.Node.Parent() Is Nothing AndAlso e.Node.Parent.Name() = "nResPartReps") Then
        If e.Node.Parent Is Nothing Then
          lblCategoryTitle.Text = e.Node.Text
        Else
          lblCategoryTitle.Text = e.Node.Parent.Text
        End If

        lblPercentiles.Visible = False
        txtPercentiles.Visible = False
        chkAutosize.Visible = False
        chkExcludeTeamDetail.Visible = False
        chkExcludeQues.Visible = False
        chkShowTimes.Visible = True
        chkShowTimesPResults.Visible = False

      ElseIf e.Node.Name = "nPartResReps" OrElse (Not e.Node.Parent() Is Nothing AndAlso e.Node.Parent.Name() = "nPartResReps") Then
        If e.Node.Parent Is Nothing Then
          lblCategoryTitle.Text = e.Node.Text
        Else
          lblCategoryTitle.Text = e.Node.Parent.Text
        End If
        ' These two options are moved to fixed positions each time this category is shown, because
        ' other categories share the same panel space.
        chkAutosize.Location = New Drawing.Point(3, 37)
        chkExcludeQues.Location = New Drawing.Point(3, 54)

        chkAutosize.Visible = True
        chkExcludeQues.Visible = True

        lblPercentiles.Visible = False
        txtPercentiles.Visible = False
        chkExcludeTeamDetail.Visible = False
        chkShowTimesPResults.Visible = True
        chkShowTimes.Visible = False

      ElseIf e.Node.Name = "nTeamScoringReps" OrElse (Not e.Node.Parent() Is Nothing AndAlso e.Node.Parent.Name() = "nTeamScoringReps") Then
        If e.Node.Parent Is Nothing Then
          lblCategoryTitle.Text = e.Node.Text
        Else
          lblCategoryTitle.Text = e.Node.Parent.Text
        End If
        chkExcludeTeamDetail.Location = New Drawing.Point(3, 20)
        chkExcludeTeamDetail.Visible = True
        lblPercentiles.Visible = False
        chkAutosize.Visible = False
        chkExcludeQues.Visible = False
        chkShowTimesPResults.Visible = False
        chkShowTimes.Visible = False
        txtPercentiles.Visible = False
      Else
        lblCategoryTitle.Text = Language.DISPLAYTEXT("RepOpts")
        chkExcludeTeamDetail.Visible = False
        txtPercentiles.Visible = False
        lblPercentiles.Visible = False
        chkAutosize.Visible = False
        chkExcludeQues.Visible = False
        chkShowTimesPResults.Visible = False
        chkShowTimes.Visible = False
        txtPercentiles.Visible = False

      End If

    Catch ex As Exception

    End Try

    ChkInsertPageBreaks()

#End Region

  End Sub

  ''' <summary>
  ''' ChkPrintPageBreaks is hidden only when none of the listed leaves is checked or selected; a
  ''' single one that is checked or selected shows it. Missing standards or competitive-scoring
  ''' bundles count as unchecked. An exception, such as on an empty tree before any session is
  ''' loaded, leaves the visibility unchanged.
  ''' </summary>
  Private Sub ChkInsertPageBreaks()
#Region "Private Sub ChkInsertPageBreaks2"
    Try
      'Report Types that sometimes interfere with Page Breaks
      If ReportTree.Nodes.Item("nDemoReps").Nodes.Item("nGraphComp").Checked = False Then
        If ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPart").Checked = False Then
          If ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartADet").Checked = False Then
            If ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartRDet").Checked = False Then
              If ReportTree.Nodes.Item("nStdReps") Is Nothing OrElse ReportTree.Nodes.Item("nStdReps").Nodes.Item("nIndStds").Checked = False Then
                If ReportTree.Nodes.Item("nCompScoringReps") Is Nothing OrElse ReportTree.Nodes.Item("nCompScoringReps").Nodes.Item("nIndScor").Checked = False Then
                  If ReportTree.Nodes.Item("nDemoReps").Nodes.Item("nGraphComp").IsSelected = False Then
                    If ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPart").IsSelected = False Then
                      If ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartADet").IsSelected = False Then
                        If ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartRDet").IsSelected = False Then
                          If ReportTree.Nodes.Item("nStdReps") Is Nothing OrElse ReportTree.Nodes.Item("nStdReps").Nodes.Item("nIndStds").IsSelected = False Then
                            If ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartRDet").IsSelected = False Then
                              If ReportTree.Nodes.Item("nStdReps") Is Nothing OrElse ReportTree.Nodes.Item("nStdReps").Nodes.Item("nIndStds").IsSelected = False Then
                                ChkPrintPageBreaks.Visible = False
                                Exit Sub
                              End If
                            End If
                          End If
                        End If
                      End If
                    End If
                  End If
                End If
              End If
            End If
          End If
        End If
      End If

      ChkPrintPageBreaks.Visible = True

    Catch ex As Exception
    End Try

#End Region
  End Sub

  Private Sub ReportTree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ReportTree.NodeMouseDoubleClick
#Region "ReportTree_NodeMouseDoubleClick2"
    ' Double-clicking a leaf runs just that report; bundle nodes are ignored. The button shows the
    ' Cancel caption during the run, so a click on it reaches the cancel branch.
    If e.Node.Parent IsNot Nothing Then
      m_bCancelBundle = False
      PBar.Visible = True
#Region "Start Report"
      BtnGenReport.Enabled = True
      BtnGenReport.Text = Language.DISPLAYTEXT("GenRepCanc")
      GenerateReport(True, e.Node)
      'Set the report Generation Method to FALSE and reset the cancel property
      'after the report has been generated. 
      BtnGenReport.Text = Language.DISPLAYTEXT("BtnGenReport")
      ' Afterwards the button's enablement again follows whether any leaf is checked.
      BtnGenReport.Enabled = AnyNodesChecked()
      PBar.Visible = False
#End Region
    End If
#End Region
  End Sub

#Region "Mouse Menu Code"
  ''' <summary>
  ''' Only the top-level bundle nodes are set; each change raises AfterCheck, which copies the state
  ''' down to the leaves.
  ''' </summary>
  Private Sub mnuItemChkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItemChkAll.Click
    ' Check All Entries in the treeView
    Dim TreeNode As TreeNode
    For Each TreeNode In ReportTree.Nodes
      TreeNode.Checked = True
    Next
  End Sub

  Private Sub mnuItemClrChks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItemClrChks.Click
    'Clear all checks in the TreeView bar
    Dim TreeNode As TreeNode
    For Each TreeNode In ReportTree.Nodes
      TreeNode.Checked = False
    Next

  End Sub

  Private Sub mnuItemCollapseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItemCollapseAll.Click
    ' Collapse All entries in the TreeView
    ReportTree.CollapseAll()
  End Sub

  Private Sub mnuItemExpandAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItemExpandAll.Click
    ' Expand All TreeView
    ReportTree.ExpandAll()
  End Sub

  ''' <summary>
  ''' Behaves exactly like the button, including the cancel branch while the Cancel caption is
  ''' showing.
  ''' </summary>
  Private Sub GenerateReportsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItemGenReps.Click
    BtnGenReport_Click(sender, e)
  End Sub

  ''' <summary>
  ''' Selects the list item matching the clicked entry, then reloads the working folder itself,
  ''' either by copying the live TPSession.xml or by unzipping the archive and converting it if
  ''' needed. The italic mark moves and m_sSessionName changes only when the clicked entry differs
  ''' from the stored index. The application attribute is read with a default, but the tree is not
  ''' rebuilt here.
  ''' </summary>
  Public Sub mnuItemSelNewSess_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuItemSelNewSess.DropDownItemClicked
#Region "mnuItemSelNewSess_DropDownItemClicked2"
#Region "Variable Declarations"
    Dim CurView As ListView
    Dim xmlReport As New Xml.XmlDocument
    Dim sDir As String = USERAPPDATA & "\Current Report"
    Dim PartApplication As String
#End Region

    If optBackup.Checked = True Then
      CurView = BackupView
    Else
      CurView = SessionView
    End If

    If e.ClickedItem.Name = Language.DISPLAYTEXT("CurSess") Then
      ' The current-session entry maps to item 0, under the same no-colon rule that
      ' FillSessionsDropDown uses to colour it red.
      If CurView.Items(0).SubItems(0).Text.Contains(":") = False Then
        CurView.Items(0).Selected = True
      End If
    Else
      ' Items(key) finds the item by Name, which FillSessions set to the session text; the
      ' current-session item has no Name, which is why it is handled separately above.
      CurView.Items(e.ClickedItem.Name).Selected = True
    End If

    ' Tag holds the index as an Object, so this comparison converts it at run time.
    If e.ClickedItem.Tag <> m_iSelectedSessionIndex Then
      e.ClickedItem.Font = DropDownItemSelectedFont
      mnuItemSelNewSess.DropDownItems.Item(m_iSelectedSessionIndex).Font = DropDownItemRegularFont
      m_iSelectedSessionIndex = e.ClickedItem.Tag
      m_sSessionName = CurView.SelectedItems().Item(0).Text
    End If

    ' The whole working folder is cleared before the new session is placed in it.
    DeleteFiles(sDir)
    If m_sSessionName = Language.DISPLAYTEXT("CurSess") Then
      If IO.File.Exists(sDir & "\TPSession.xml") Then
        IO.File.Delete(sDir & "\TPSession.xml")
      End If
      Dim sCurSessionPath As String = USERAPPDATA & "\Current Session\TPSession.xml"
      If m_bCurSessionInTemp Then sCurSessionPath = System.IO.Path.GetTempPath & "Turning Technologies\TestingPoint\Current Session\TPSession.xml"
      If IO.File.Exists(sCurSessionPath) Then
        IO.File.Copy(sCurSessionPath, sDir & "\TPSession.xml")
      End If
    Else
      If optSessions.Checked = True Then
        UnZipFile(m_sMyDocs & "\Sessions\" & CurView.SelectedItems(0).Text & ".tpz", sDir)
      Else
        UnZipFile(m_sMyDocs & "\Sessions\Backup\" & CurView.SelectedItems(0).Text & ".tpz", sDir)
      End If
      If tpzNeedsConverted(sDir) Then
        tpzConvert(sDir)
      End If
    End If


    'Load the file with the XML Elements/attibutes
    xmlReport.XmlResolver = Nothing
    Try
      xmlReport.Load(USERAPPDATA & "\Current Report\TPSession.xml")
    Catch ex As Exception
      Language.TPMessageBox(Language.DISPLAYTEXT("MsgNoSessionText"), Language.DISPLAYTEXT("tabReports"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      FillSessions()
    End Try

    ' A missing attribute throws on .Value and is caught; an empty attribute is given the same
    ' default below.
    Try
      PartApplication = xmlReport.SelectSingleNode("session").Attributes("application").Value
    Catch ex As Exception
      'If the application attribute is missing, treat the session as a TurningPoint session.
      PartApplication = "TurningPoint"
    End Try
    If PartApplication = "" Then
      PartApplication = "TurningPoint"
    End If

    xmlReport = Nothing
#End Region

  End Sub

  Private Sub mnuItemSelNewSess_DropDownOpened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemSelNewSess.DropDownOpened
    ' sender is the menu item, accessed late-bound. Its entry count is compared with SessionView
    ' even in backup mode, and a mismatch rebuilds the menu from the visible list.
    If sender.DropDownItems.Count <> SessionView.Items.Count Then
      Me.FillSessionsDropDown()
    End If
  End Sub

#End Region

  Private Sub ShortcutKeyDownHandler(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    ' Keyboard shortcuts are kept here.
#Region "ShortcutKeyDownHandler2"
    Dim e2 As ToolBarButtonClickEventArgs
    Dim lvwCurView As ListView
    Try
      ' F1 sets the help string, F2 generates on the reports tab, Enter moves to the reports tab
      ' when a session is selected, F5 refreshes, F7 and Delete act as toolbar clicks (Delete only
      ' on the sessions tab), Ctrl with L, X, C or K drives the tree menu, and Escape closes. Any
      ' exception is swallowed.
      Select Case e.KeyCode
        Case Keys.F1
          ' Help-Keyboard based -- it comes up as a tooltip instead of a window.
          Me.HelpProvider1.SetHelpString(Me, Language.DISPLAYTEXT("frmMainHelpProvider1String2"))
        Case Keys.F2
          If TabControl1.SelectedIndex = 1 Then
            BtnGenReport_Click(sender, e)   'Same as a click of the GenRep Button
          End If
        Case Keys.Enter, Keys.Return
          If optSessions.Checked = True Then
            lvwCurView = SessionView
          Else
            lvwCurView = BackupView
          End If
          If TabControl1.SelectedIndex = 0 AndAlso lvwCurView.SelectedItems.Count > 0 Then
            ' Changing SelectedIndex raises TabControl1_SelectedIndexChanged, which loads the
            ' session and may switch back to tab 0.
            TabControl1.SelectedIndex = 1
          End If
          lvwCurView = Nothing
        Case Keys.F5
          If SessionView.Visible = True OrElse BackupView.Visible = True Then
            FillSessions()
          End If

        Case Keys.F7 'Open Scheme
          ' The handler switches on IndexOf, so ToolBarButton11 and ToolBarButton12 reach open and
          ' delete only while they sit at index 0 and 1 of ToolBar5.
          e2 = New ToolBarButtonClickEventArgs(ToolBarButton11)
          ToolBar5_ButtonClick(sender, e2)
        Case Keys.Delete 'Delete Scheme
          If TabControl1.SelectedIndex > 0 Then Exit Try
          e2 = New ToolBarButtonClickEventArgs(ToolBarButton12)
          ToolBar5_ButtonClick(sender, e2)
        Case Keys.L
          If e.Control Then mnuItemClrChks_Click(sender, e)
        Case Keys.X
          If e.Control Then mnuItemExpandAll_Click(sender, e)
        Case Keys.C
          If e.Control Then mnuItemCollapseAll_Click(sender, e)
        Case Keys.K
          If e.Control Then mnuItemChkAll_Click(sender, e)
        Case Keys.G
          ' Ctrl+G only starts generation, never cancels. The check is against the localized cancel
          ' caption.
          If e.Control Then
            'This is to make senseof pressing G again when the Selected SessionsItem is the last Item in the lixt.
            If BtnGenReport.Text <> Language.DISPLAYTEXT("GenRepCanc") Then
              BtnGenReport_Click(sender, e)
            End If
          End If
        Case Keys.Escape
          Me.Close()

      End Select

    Catch ex As Exception

    End Try
#End Region

  End Sub

#End Region
#End Region
#Region "Other Subs/Functions"

  Private Sub DeleteBundleFiles()
#Region "Private Sub DeleteBundleFiles2"
    ' Empties Bundle by deleting it recursively and recreating it; when the folder is missing
    ' nothing is created here, since frmMain_Load makes it at startup.
    If IO.Directory.Exists(USERAPPDATA & "\Bundle") Then
      IO.Directory.Delete(USERAPPDATA & "\Bundle", True)
      IO.Directory.CreateDirectory(USERAPPDATA & "\Bundle")
    End If
#End Region
  End Sub

  Private Sub chkAutosize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutosize.Click, chkExcludeQues.Click, chkShowTimesPResults.Click
#Region "chkAutosize_Click2"
#Region "Variable Declarations"
    Dim sName As String

#End Region

    ' The branch depends on the sender's lower-cased Name, read late-bound, so renaming these
    ' checkboxes changes which branch runs. Autosize and show times each uncheck exclude
    ' questions, and exclude questions unchecks both of the others.
    sName = sender.name.ToString.ToLower
    If sName = "chkautosize" OrElse sName = "chkshowtimespresults" Then
      chkExcludeQues.Checked = False
    Else
      '"chkexcludeques"
      chkAutosize.Checked = False
      chkShowTimesPResults.Checked = False
    End If
#End Region

  End Sub
#End Region

  Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
    'If the Index if 1 then the reports tab is being selected

    If sender.SelectedIndex = 1 Then

      If Not CopyTPZtoCurrentReport() Then
        TabControl1.SelectedIndex = 0
        System.Windows.Forms.Application.DoEvents()
        TabControl1.Refresh()
        Exit Sub
      End If

      'Update new seleccted item in the DropDownMenu
      mnuItemSelNewSess.DropDownItems.Item(m_iSelectedSessionIndex).Font = DropDownItemRegularFont
      If optSessions.Checked Then
        m_iSelectedSessionIndex = SessionView.SelectedItems.Item(0).Index
        mnuItemSelNewSess.DropDownItems.Item(SessionView.SelectedItems().Item(0).Text).Font = DropDownItemSelectedFont
      Else
        m_iSelectedSessionIndex = BackupView.SelectedItems.Item(0).Index
        mnuItemSelNewSess.DropDownItems.Item(BackupView.SelectedItems().Item(0).Text).Font = DropDownItemSelectedFont
      End If

    End If
  End Sub

  Private Sub Sessions_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionView.DoubleClick, BackupView.DoubleClick

    'If a session is clicked on twice in a row switch to the report tab and 
    'default to the first report category to select.
    If Not CopyTPZtoCurrentReport() Then
      'Go back to session tab if there is no CURRENT SESSION to open.
      TabControl1.SelectedIndex = 0
      System.Windows.Forms.Application.DoEvents()
    Else
      TabControl1.SelectedIndex = 1
    End If
  End Sub

#Region "Listview functions"
  Private Sub SessionListViews_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionView.SelectedIndexChanged, BackupView.SelectedIndexChanged
#Region "Selected Index Changed"
    Try
      'Add the name of the Selected Session to the title bar
      Me.Text = Language.DISPLAYTEXT("tabReports") & " - " & sender.SelectedItems(0).Text

      'If Report is clicked before the root node then it throws an exception
      'Only do this if the user has clicked on the Session Tab.
      If (optSessions.Checked AndAlso SessionView.SelectedItems.Count > 0) _
      OrElse ((optBackup.Checked AndAlso BackupView.SelectedItems.Count > 0)) Then
        ' Every selection change unpacks the chosen session into the working folder, so the
        ' reports tab opens on the latest selection.
        Call CopyTPZtoCurrentReport()
      End If


    Catch ex As Exception
      Me.Text = Language.DISPLAYTEXT("tabReports")
    End Try
#End Region
  End Sub

  Private Sub chkShowTimes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTimes.CheckedChanged
    ' Mirrors the check state into the shared gbShowTimes flag; sender is read late-bound.
    gbShowTimes = sender.checked
  End Sub


#End Region

End Class
