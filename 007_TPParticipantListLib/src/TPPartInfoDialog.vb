Partial Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ''' <summary>
    ''' Starts as Nothing, as do APPDATA and m_sListPath below. VB's = and &lt;&gt; treat Nothing
    ''' and "" alike, but calling a String method on Nothing throws, so String.IsNullOrEmpty is the
    ''' check that covers both.
    ''' </summary>
    Private m_sCustomSavePath As String


    ''' <summary>
    ''' As a Private instance field, it is shared by every method of one dialog, and each new
    ''' TPPartInfoDialog keeps its own value, so a path set on one dialog does not carry over to
    ''' another.
    ''' </summary>
    Private m_sListPath As String
    ''' <summary>
    ''' Boolean fields start False on each new dialog and keep their value between calls, so a
    ''' method that sets one to True must set it back to False itself if a later pass should start
    ''' clean.
    ''' </summary>
    Private m_DupIDsFound As Boolean
    Private m_InvalidWeight As Boolean

    ''' <summary>
    ''' Dim at class level makes these Private, like the m_ fields above; both start at 0 until
    ''' assigned.
    ''' </summary>
    Dim m_iRow As Integer
    Dim m_iCol As Integer
    '********Find and Replace
    Private m_ofrmFind As frmFind
    ''' <summary>
    ''' _Edited does not follow the m_ prefix of its neighbours, but it is the same kind of field:
    ''' Private, Boolean, and False until assigned.
    ''' </summary>
    Private _Edited As Boolean

    '******************************
    Private m_bCheckDuplicates As Boolean

#End Region

    ''' <summary>
    ''' Friend lets any code in the same assembly reach these controls, not only this form. Each
    ''' field is Nothing until a control is assigned to it, so a Handles clause naming it binds
    ''' nothing before then.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReturn As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Separators only draw a dividing line between menu items. WithEvents on them allows handlers
    ''' but has no effect on layout.
    ''' </summary>
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFreeze As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGetBBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGetWebCT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGetDelText As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can touch the grid and
    ''' menus directly, but it fires only while the message loop is running.
    ''' </summary>
    Friend WithEvents tmrOpen As System.Windows.Forms.Timer
    ''' <summary>
    ''' A Button does not close the form on its own; closing on click comes from its DialogResult
    ''' property, from the form's AcceptButton or CancelButton, or from a handler.
    ''' </summary>
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAddFieldOrGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRenameField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddGrp As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ContextMenuStrip appears only when it is assigned to a control's ContextMenuStrip property
    ''' or opened with Show, so these three menus stay hidden until code or designer settings attach
    ''' them.
    ''' </summary>
    Friend WithEvents ColumnMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RowMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CellMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CellMnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CellMnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CellMnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RowMnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RowMnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RowMnuDelRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RowMnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuAddCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuRemoveCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColMnuAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuAddGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuRenameCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColMnuFreeze As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuSort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RowMnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RowMnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CellMnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CellMnuAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RowMnuAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnuAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelRow As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' CheckedChanged is raised both when the user clicks and when code assigns Checked, so a
    ''' handler for it also runs during any programmatic change.
    ''' </summary>
    Friend WithEvents chkMode As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' One ToolTip component can hold text for many controls through SetToolTip, so this single
    ''' field can serve every control on the form.
    ''' </summary>
    Friend WithEvents ttipInfo As System.Windows.Forms.ToolTip
    Friend WithEvents lblTips As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblPartCnt As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The field type is written with its namespace, TPParticipantListLib. A WithEvents field can
    ''' hold any class, not only framework controls.
    ''' </summary>
    Friend WithEvents TpOrangePanel1 As TPParticipantListLib.TPOrangePanel
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Being WithEvents, every Handles clause on PLGridView binds through this field; assigning
    ''' another grid to it unhooks those handlers from the old grid and attaches them to the new
    ''' one.
    ''' </summary>
    Friend WithEvents PLGridView As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' An IContainer disposes every component added to it when its own Dispose is called. Unlike
    ''' the control fields around it, this one is Private.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnDone As System.Windows.Forms.Button
    ''' <summary>
    ''' Panel1, Panel2 and Panel3 are containers. Setting Visible or Enabled to False on a panel
    ''' hides or disables every control inside it as well.
    ''' </summary>
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    ''' <summary>
    ''' A Char field starts as Nothing, which for Char is the null character Chr(0), not a space. A
    ''' comparison against a typed key is False until a value is assigned.
    ''' </summary>
    Private cEnglishKey As Char


End Class
