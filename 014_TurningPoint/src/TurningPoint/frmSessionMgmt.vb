' Declares the fields of a Windows Forms form: its working state and every control it hosts. The
' state includes a participant list, a scheme name, a save location, step and edit flags, and sort
' settings. The controls include list views, tab pages, toolbars, radio-button groups, file
' dialogs, a progress bar and a timer. All of these are instance fields, so any member of this
' partial class can read or change the same values, and the WithEvents controls can be wired to
' handlers through Handles clauses. Option Strict Off allows late binding and implicit narrowing
' conversions, which are checked at run time rather than at compile time.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Management
Imports System.Data.SqlClient
Imports ChilkatDotNet
Namespace TurningPoint

Partial Public Class frmSessionMgmt
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public, so code outside the form can read or replace this participant list directly; no
    ''' field here initializes it.
    ''' </summary>
    Public m_tCurPartList As TPSessionManagementOther.ParticipantList
	''' <summary>
	''' A Declare in a class is Public and Shared by default, so it can be called without a form
	''' instance. The Win32 OpenIcon restores a minimized window from its handle and returns nonzero
	''' on success.
	''' </summary>
	Declare Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
    ''' <summary>
    ''' The Win32 SetForegroundWindow returns nonzero if the window was brought to the front.
    ''' Windows may refuse when the calling process is not in the foreground, so a zero result is
    ''' possible even with a valid handle.
    ''' </summary>
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    ''' <summary>
    ''' This string starts as Nothing, not an empty string, until something assigns it, so
    ''' comparisons should allow for Nothing.
    ''' </summary>
    Private m_sCurScheme As String


    ''' <summary>
    ''' This starts as Nothing, so code reading it needs to handle the unassigned case.
    ''' </summary>
    Private m_sCustomSaveLoc As String
    ''' <summary>
    ''' A Byte holds 0 to 255. Because Option Strict is Off, assigning an Integer such as 256
    ''' compiles but throws OverflowException at run time, while 255 fits.
    ''' </summary>
    Private m_ButtonVal As Byte
    Private m_ReportsExePath As String
    ''' <summary>
    ''' Booleans start as False, so this flag reads False until code sets it.
    ''' </summary>
    Private m_HasSessionData As Boolean

    ''' <summary>
    ''' Public, so other forms can set this name before or after the form is shown; it starts as
    ''' Nothing.
    ''' </summary>
    Public m_sSessionName As String
	''' <summary>
	''' This field is named like the Keys enumeration it is typed as. It starts at 0, which is
	''' Keys.None.
	''' </summary>
	Private Keys As System.Windows.Forms.Keys
	''' <summary>
	''' This holds a TabPage reference that starts as Nothing. A TabPage can belong to only one
	''' TabControl at a time, so adding it to a control moves it there.
	''' </summary>
	Public TabHold As System.Windows.Forms.TabPage

	''' <summary>
	''' An Integer index that starts at 0. A value of 0 is indistinguishable from a real first-item
	''' selection unless code sets it to something else first.
	''' </summary>
	Private m_iSelectedSessionIndex As Integer
	''' <summary>
	''' Flags 31 to 38 are all False on creation. Each member that sets one is responsible for
	''' clearing it again, because nothing here resets them.
	''' </summary>
	Private m_bStopExportStep As Boolean
	Private m_bSessionEdited As Boolean
	''' <summary>
	''' Public, so a caller can read whether the export was saved once the form closes.
	''' </summary>
	Public m_bExportSaved As Boolean
	Private m_ExportVersion As String
	''' <summary>
	''' This list is declared but not created here, so it is Nothing until code assigns a new
	''' List(Of Integer); calling Add before that throws NullReferenceException.
	''' </summary>
	Private ChkChangedIndex As List(Of Integer)
	''' <summary>
	''' Starts False; reading it tells other members whether the deletion path is running at that
	''' moment.
	''' </summary>
	Private m_bInDelete As Boolean
	Private m_bTipClosed As Boolean
	Private m_bExportLaunched As Boolean

	''' <summary>
	''' Fields 40 to 43 start as False and 0. A sort comparison that reads m_iSortOrder or
	''' m_iLastColClicked before they are set sees column 0 and order 0.
	''' </summary>
	Private m_bUseOrder As Boolean
	Private m_iLastColClicked As Integer
	Private m_iTipTime As Integer
	Private m_iSortOrder As Integer

	''' <summary>
	''' Holds a SortInfo value that no code here initializes.
	''' </summary>
	Private m_tMergeSessions As SortInfo
	Private m_sMSaveName As String

    ''' <summary>
    ''' Friend limits this label to the same assembly, while most controls here are Public and
    ''' reachable from any assembly that references the form.
    ''' </summary>
    Friend WithEvents lblIVal As System.Windows.Forms.Label
    ''' <summary>
    ''' CLSCompliant(False) exempts these public fields from CLS checking. The compiler enforces CLS
    ''' rules only when the assembly itself is marked CLSCompliant(True).
    ''' </summary>
    <CLSCompliant(False)> Public WithEvents lblCVal As System.Windows.Forms.Label
    <CLSCompliant(False)> Public WithEvents MenuItemChgCVal As System.Windows.Forms.MenuItem
    <CLSCompliant(False)> Public WithEvents MenuItemChgIVal As System.Windows.Forms.MenuItem
    <CLSCompliant(False)> Public WithEvents lblRefresh As System.Windows.Forms.Label

    <CLSCompliant(False)> Public WithEvents Panel2 As System.Windows.Forms.Panel
    <CLSCompliant(False)> Public WithEvents Panel5 As System.Windows.Forms.Panel
    <CLSCompliant(False)> Public WithEvents tabHeaders As System.Windows.Forms.TabPage
    <CLSCompliant(False)> Public WithEvents HeadersGrid As System.Windows.Forms.DataGridView
    <CLSCompliant(False)> Public WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
    <CLSCompliant(False)> Public WithEvents lblRespType As System.Windows.Forms.Label
    <CLSCompliant(False)> Public WithEvents Panel1 As System.Windows.Forms.Panel
    <CLSCompliant(False)> Public WithEvents optChars As System.Windows.Forms.RadioButton
    <CLSCompliant(False)> Public WithEvents optNumeric As System.Windows.Forms.RadioButton
    <CLSCompliant(False)> Public WithEvents AddHeadersLink As System.Windows.Forms.LinkLabel
    <CLSCompliant(False)> Public WithEvents colHeaders As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Like the other MenuItem fields, this is a legacy menu item. It raises Click only after it
    ''' has been added to a MainMenu or ContextMenu.
    ''' </summary>
    <CLSCompliant(False)> Public WithEvents mnuGotToKeepEmSeparated As System.Windows.Forms.MenuItem
    <CLSCompliant(False)> Public WithEvents mnuChgKeys As System.Windows.Forms.MenuItem
    <CLSCompliant(False)> Public WithEvents mnuChgRange As System.Windows.Forms.MenuItem
    <CLSCompliant(False)> Public WithEvents linkReps As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' Under the Windows Forms designer convention, this container owns non-visual components so
    ''' they are disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
	''' <summary>
	''' ProgressBar.Value must stay between Minimum and Maximum; setting it outside that range
	''' throws ArgumentOutOfRangeException.
	''' </summary>
	Public WithEvents PBar As System.Windows.Forms.ProgressBar
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	''' <summary>
	''' Both file dialogs return DialogResult.OK only when the user confirms, so FileName should be
	''' read only after checking that result.
	''' </summary>
	Public WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Public WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	Public WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
	Public WithEvents SessionView As System.Windows.Forms.ListView
	Public WithEvents BackupView As System.Windows.Forms.ListView
    ''' <summary>
    ''' RadioButtons are mutually exclusive only with siblings in the same parent container. This
    ''' pair, and the numbered option groups below, keep their either-or behaviour only while each
    ''' group shares one parent.
    ''' </summary>
    Public WithEvents optBackup As System.Windows.Forms.RadioButton
    Public WithEvents optSessions As System.Windows.Forms.RadioButton
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents ChkAdd As System.Windows.Forms.CheckBox
    Public WithEvents TxtEmail As System.Windows.Forms.TextBox
    Public WithEvents EmailSessionView As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Public WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Public WithEvents ChkUseSchemes As System.Windows.Forms.CheckBox
    Public WithEvents SchemeView As System.Windows.Forms.ListView
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents tabQuestions As System.Windows.Forms.TabPage
    Public WithEvents tabPartInfo As System.Windows.Forms.TabPage
    Public WithEvents tabResponses As System.Windows.Forms.TabPage
    Public WithEvents tabScores As System.Windows.Forms.TabPage
    ''' <summary>
    ''' In Details view, each ListView item needs one SubItem per column after the first to fill
    ''' every column. Missing SubItems leave those cells blank.
    ''' </summary>
    Public WithEvents IndView As System.Windows.Forms.ListView
    Public WithEvents ResultsView As System.Windows.Forms.ListView
    Public WithEvents optVertical As System.Windows.Forms.RadioButton
    Public WithEvents optHorizontal As System.Windows.Forms.RadioButton
    Public WithEvents optCI As System.Windows.Forms.RadioButton
    Public WithEvents optPVALS As System.Windows.Forms.RadioButton
    Public WithEvents lblTotPoints As System.Windows.Forms.Label
    Public WithEvents txtTotpoints As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' CheckBoxes, unlike RadioButtons, are independent, so any combination of these three
    ''' score-format boxes can be checked at once.
    ''' </summary>
    Public WithEvents chkScoreFormat1 As System.Windows.Forms.CheckBox
    Public WithEvents chkScoreFormat2 As System.Windows.Forms.CheckBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' With the default DropDown style, these combo boxes accept typed text as well as list
    ''' choices, so their Text may not match any item.
    ''' </summary>
    Public WithEvents txtScale0 As System.Windows.Forms.ComboBox
    Public WithEvents txtScale1 As System.Windows.Forms.ComboBox
    Public WithEvents txtScale2 As System.Windows.Forms.ComboBox
    Public WithEvents txtScale3 As System.Windows.Forms.ComboBox
    Public WithEvents txtScale4 As System.Windows.Forms.ComboBox
    Public WithEvents txtScale5 As System.Windows.Forms.ComboBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    ''' <summary>
    ''' Panels such as this one group their child controls. Hiding the panel hides all of its
    ''' children with it.
    ''' </summary>
    Friend WithEvents pnlExportStep3 As System.Windows.Forms.Panel
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents DataView As System.Windows.Forms.ListView
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents optDelFor As System.Windows.Forms.RadioButton
    Friend WithEvents pnlDelimiter As System.Windows.Forms.Panel
    ''' <summary>
    ''' The numbered option groups here depend on the same parent-container rule as the pair above
    ''' for their mutual exclusion.
    ''' </summary>
    Public WithEvents optDelimiter0 As System.Windows.Forms.RadioButton
    Public WithEvents optDelimiter3 As System.Windows.Forms.RadioButton
    Public WithEvents optDelimiter1 As System.Windows.Forms.RadioButton
    Public WithEvents optDelimiter4 As System.Windows.Forms.RadioButton
    Public WithEvents optDelimiter2 As System.Windows.Forms.RadioButton
    Public WithEvents txtDelimiter As System.Windows.Forms.TextBox
    Public WithEvents optFixWid As System.Windows.Forms.RadioButton
    Friend WithEvents pnlFixed As System.Windows.Forms.Panel
    Public WithEvents txtFixed As System.Windows.Forms.TextBox
    Public WithEvents optFixed2 As System.Windows.Forms.RadioButton
    Public WithEvents optFixed4 As System.Windows.Forms.RadioButton
    Public WithEvents optFixed1 As System.Windows.Forms.RadioButton
    Public WithEvents optFixed3 As System.Windows.Forms.RadioButton
    Public WithEvents optFixed0 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlJoin As System.Windows.Forms.Panel
    Public WithEvents txtJoin As System.Windows.Forms.TextBox
    Public WithEvents optJoin2 As System.Windows.Forms.RadioButton
    Public WithEvents optJoin4 As System.Windows.Forms.RadioButton
    Public WithEvents optJoin1 As System.Windows.Forms.RadioButton
    Public WithEvents optJoin3 As System.Windows.Forms.RadioButton
    Public WithEvents optJoin0 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlText As System.Windows.Forms.Panel
    Public WithEvents optText2 As System.Windows.Forms.RadioButton
    Public WithEvents optText1 As System.Windows.Forms.RadioButton
    Public WithEvents optText0 As System.Windows.Forms.RadioButton
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents txtExample As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ListView items refer to images by index or key in an ImageList. Removing or reordering its
    ''' images changes the icon each item shows.
    ''' </summary>
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Public WithEvents lblEmailFile As System.Windows.Forms.Label
    ''' <summary>
    ''' A legacy ToolBar raises ButtonClick with the clicked ToolBarButton in its event arguments. A
    ''' single handler therefore tells buttons apart by comparing that reference with these fields.
    ''' </summary>
    Public WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Public WithEvents ToolBar2 As System.Windows.Forms.ToolBar
    Public WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBar3 As System.Windows.Forms.ToolBar
    Public WithEvents tbbOpenExportScheme As System.Windows.Forms.ToolBarButton
    Public WithEvents tbbDeleteExportScheme As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlExportStep4 As System.Windows.Forms.Panel
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents ToolBar4 As System.Windows.Forms.ToolBar
    Public WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Public WithEvents txtExport As System.Windows.Forms.TextBox
    Public WithEvents QuestionView As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Public WithEvents Partview As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Public WithEvents Bonusview As System.Windows.Forms.ListView
    Public WithEvents QnAView As System.Windows.Forms.ListView
    Public WithEvents chkScoreFormat0 As System.Windows.Forms.CheckBox
    Public WithEvents lblCurScheme As System.Windows.Forms.Label
    Public WithEvents TabData As System.Windows.Forms.TabControl
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Public WithEvents AnswerView As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Public WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Public WithEvents optAnsNone As System.Windows.Forms.RadioButton
    Public WithEvents optAnsCor As System.Windows.Forms.RadioButton
    Public WithEvents optAnsAll As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A legacy ContextMenu appears only when it is assigned to a control's ContextMenu property or
    ''' shown explicitly.
    ''' </summary>
    Public WithEvents PartViewPopupMenu As System.Windows.Forms.ContextMenu
    Public WithEvents PartListRefresh As System.Windows.Forms.MenuItem
    Public WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Public WithEvents ToolBar5 As System.Windows.Forms.ToolBar
    Public WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Public WithEvents ChkIncludePPT As System.Windows.Forms.CheckBox
    Public WithEvents BtnSendFiles As System.Windows.Forms.Button
    Public WithEvents BtnMerge As System.Windows.Forms.Button
    Public WithEvents BtnExtractSessionXML As System.Windows.Forms.Button
    Public WithEvents BtnExtractPPP As System.Windows.Forms.Button
    Public WithEvents BtnExportSessionData As System.Windows.Forms.Button
    Public WithEvents btnBack As System.Windows.Forms.Button
    Public WithEvents btnNext As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents BtnClearBkUpSession As System.Windows.Forms.Button
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents EditQuesView As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Public WithEvents EditAnsView As System.Windows.Forms.ListView
    Public WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    Public WithEvents EditQuesMenu As System.Windows.Forms.ContextMenu
    Public WithEvents EditAnsMenu As System.Windows.Forms.ContextMenu
    Public WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Public WithEvents pnlEditSession As System.Windows.Forms.Panel
    Public WithEvents lblEditQuesInfo As System.Windows.Forms.Label
    Public WithEvents lblEditAnsInfo As System.Windows.Forms.Label
    Public WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Public WithEvents btnSaveEditedSession As System.Windows.Forms.Button
    Public WithEvents BtnExtractPartList As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can update controls
    ''' directly. It fires only while Enabled is True, and it keeps firing until it is stopped.
    ''' </summary>
    Public WithEvents tmrCmdLine As System.Windows.Forms.Timer
    ''' <summary>
    ''' Like the other buttons, this one raises Click only while it is Enabled.
    ''' </summary>
    Public WithEvents btnFinish As System.Windows.Forms.Button

End Class
End Namespace
