Namespace TurningPoint
Partial Class frmRanking
    Inherits System.Windows.Forms.Form

    Friend WithEvents ScaleView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ScaleMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents ItemMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnEItem As System.Windows.Forms.MenuItem
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tbarItems As System.Windows.Forms.ToolBar
    Friend WithEvents btnLoadItems As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveItems As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbAdded As System.Windows.Forms.TextBox

    ' Designer part: the step panels, criteria and option controls and the form fields the
    ' wizard code uses.
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lblLoad As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' Wizard state: the step shown (0 items, 1 criteria, 2 scale, 3 review) and its panels.
    Private curr As Integer
    Private m_iLastStep As Integer
    Private picStep() As System.Windows.Forms.Panel
    Private Lset As Boolean
    ' Slide building state shared by BuildXYZ/BuildPairedComp and FinishBuilding(2008).
    Private sCriteria(3) As String
    Private iXYZ As Integer
    Private sTemp As String
    Private sRankGUID As String
    Private sScale As String
    Private offset As Integer
    Private lIndex As Integer
    Private lStartIndex As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        picStep = New System.Windows.Forms.Panel() {Panel1, Panel2, Panel3, Panel4}
        maxR = 10
        AddScaleItems()
        SetFormText()
        Call Language.RTLAlignForm(Me)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbAdded = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.ListView = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tbarItems = New System.Windows.Forms.ToolBar
        Me.btnLoadItems = New System.Windows.Forms.ToolBarButton
        Me.btnSaveItems = New System.Windows.Forms.ToolBarButton
        Me.ItemMenu = New System.Windows.Forms.ContextMenu
        Me.mnEItem = New System.Windows.Forms.MenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.Label13 = New System.Windows.Forms.Label
        Me.ScaleView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ScaleMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.btnReset = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.lblLoad = New System.Windows.Forms.Label
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.InsertTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Step panels: 0 items, 1 criteria, 2 rating scale, 3 review
        '
        For Each p As System.Windows.Forms.Panel In New System.Windows.Forms.Panel() {Me.Panel1, Me.Panel2, Me.Panel3, Me.Panel4}
            p.Location = New System.Drawing.Point(0, 0)
            p.Size = New System.Drawing.Size(560, 360)
            p.BackColor = System.Drawing.Color.White
        Next
        Me.Panel1.Name = "Panel1"
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Visible = False
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Visible = False
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Visible = False
        '
        'Step 0: the items to rank
        '
        Me.Label4.Location = New System.Drawing.Point(12, 10)
        Me.Label4.Size = New System.Drawing.Size(530, 20)
        Me.Label4.Name = "Label4"
        Me.Label5.Location = New System.Drawing.Point(12, 36)
        Me.Label5.Size = New System.Drawing.Size(400, 18)
        Me.Label5.Name = "Label5"
        Me.tbAdded.Location = New System.Drawing.Point(12, 56)
        Me.tbAdded.Size = New System.Drawing.Size(420, 21)
        Me.tbAdded.Name = "tbAdded"
        Me.btnAdd.Location = New System.Drawing.Point(440, 54)
        Me.btnAdd.Size = New System.Drawing.Size(100, 24)
        Me.btnAdd.Name = "btnAdd"
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnLoadItems.Name = "btnLoadItems"
        Me.btnLoadItems.Text = "Load"
        Me.btnSaveItems.Name = "btnSaveItems"
        Me.btnSaveItems.Text = "Save"
        Me.tbarItems.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnLoadItems, Me.btnSaveItems})
        Me.tbarItems.Dock = System.Windows.Forms.DockStyle.None
        Me.tbarItems.ImageList = Me.ImageList1
        Me.tbarItems.Location = New System.Drawing.Point(12, 84)
        Me.tbarItems.Size = New System.Drawing.Size(530, 28)
        Me.tbarItems.ShowToolTips = True
        Me.tbarItems.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.tbarItems.Name = "tbarItems"
        Me.mnEItem.Index = 0
        Me.ItemMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnEItem})
        Me.ColumnHeader2.Width = 500
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.ListView.FullRowSelect = True
        Me.ListView.HideSelection = False
        Me.ListView.LabelEdit = True
        Me.ListView.Location = New System.Drawing.Point(12, 116)
        Me.ListView.Size = New System.Drawing.Size(530, 236)
        Me.ListView.View = System.Windows.Forms.View.Details
        Me.ListView.Name = "ListView"
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.Label5, Me.tbAdded, Me.btnAdd, Me.tbarItems, Me.ListView})
        '
        'Step 1: what to build and the criteria
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(10, 18)
        Me.RadioButton1.Size = New System.Drawing.Size(250, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton2.Location = New System.Drawing.Point(270, 18)
        Me.RadioButton2.Size = New System.Drawing.Size(250, 20)
        Me.RadioButton2.Name = "RadioButton2"
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButton1, Me.RadioButton2})
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Size = New System.Drawing.Size(530, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.Label8.Location = New System.Drawing.Point(12, 62)
        Me.Label8.Size = New System.Drawing.Size(530, 18)
        Me.Label8.Name = "Label8"
        Me.Label9.Location = New System.Drawing.Point(12, 88)
        Me.Label9.Size = New System.Drawing.Size(160, 21)
        Me.Label9.Name = "Label9"
        Me.TextBox1.Location = New System.Drawing.Point(180, 88)
        Me.TextBox1.Size = New System.Drawing.Size(362, 21)
        Me.TextBox1.Name = "TextBox1"
        Me.Label10.Location = New System.Drawing.Point(12, 116)
        Me.Label10.Size = New System.Drawing.Size(160, 21)
        Me.Label10.Name = "Label10"
        Me.TextBox2.Location = New System.Drawing.Point(180, 116)
        Me.TextBox2.Size = New System.Drawing.Size(362, 21)
        Me.TextBox2.Name = "TextBox2"
        Me.CheckBox1.Location = New System.Drawing.Point(12, 146)
        Me.CheckBox1.Size = New System.Drawing.Size(530, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.PictureBox3.BackColor = System.Drawing.Color.DarkGray
        Me.PictureBox3.Location = New System.Drawing.Point(12, 172)
        Me.PictureBox3.Size = New System.Drawing.Size(6, 21)
        Me.PictureBox3.Name = "PictureBox3"
        Me.Label11.BackColor = System.Drawing.Color.DarkGray
        Me.Label11.Location = New System.Drawing.Point(20, 172)
        Me.Label11.Size = New System.Drawing.Size(152, 21)
        Me.Label11.Name = "Label11"
        Me.TextBox3.Enabled = False
        Me.TextBox3.Location = New System.Drawing.Point(180, 172)
        Me.TextBox3.Size = New System.Drawing.Size(362, 21)
        Me.TextBox3.Name = "TextBox3"
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(10, 18)
        Me.RadioButton3.Size = New System.Drawing.Size(240, 20)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton4.Location = New System.Drawing.Point(10, 40)
        Me.RadioButton4.Size = New System.Drawing.Size(240, 20)
        Me.RadioButton4.Name = "RadioButton4"
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButton3, Me.RadioButton4})
        Me.GroupBox2.Location = New System.Drawing.Point(12, 202)
        Me.GroupBox2.Size = New System.Drawing.Size(260, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.CheckBox5.Enabled = False
        Me.CheckBox5.Location = New System.Drawing.Point(10, 18)
        Me.CheckBox5.Size = New System.Drawing.Size(240, 20)
        Me.CheckBox5.Name = "CheckBox5"
        Me.Label12.Enabled = False
        Me.Label12.Location = New System.Drawing.Point(10, 40)
        Me.Label12.Size = New System.Drawing.Size(240, 16)
        Me.Label12.Name = "Label12"
        Me.RadioButton5.Checked = True
        Me.RadioButton5.Enabled = False
        Me.RadioButton5.Location = New System.Drawing.Point(20, 58)
        Me.RadioButton5.Size = New System.Drawing.Size(110, 20)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton6.Enabled = False
        Me.RadioButton6.Location = New System.Drawing.Point(136, 58)
        Me.RadioButton6.Size = New System.Drawing.Size(110, 20)
        Me.RadioButton6.Name = "RadioButton6"
        Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox5, Me.Label12, Me.RadioButton5, Me.RadioButton6})
        Me.GroupBox4.Location = New System.Drawing.Point(282, 202)
        Me.GroupBox4.Size = New System.Drawing.Size(260, 84)
        Me.GroupBox4.Name = "GroupBox4"
        Me.CheckBox2.Location = New System.Drawing.Point(10, 18)
        Me.CheckBox2.Size = New System.Drawing.Size(250, 20)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox3.Location = New System.Drawing.Point(270, 18)
        Me.CheckBox3.Size = New System.Drawing.Size(250, 20)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox4.Enabled = False
        Me.CheckBox4.Location = New System.Drawing.Point(10, 40)
        Me.CheckBox4.Size = New System.Drawing.Size(250, 20)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox6.Enabled = False
        Me.CheckBox6.Location = New System.Drawing.Point(270, 40)
        Me.CheckBox6.Size = New System.Drawing.Size(250, 20)
        Me.CheckBox6.Name = "CheckBox6"
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox2, Me.CheckBox3, Me.CheckBox4, Me.CheckBox6})
        Me.GroupBox3.Location = New System.Drawing.Point(12, 290)
        Me.GroupBox3.Size = New System.Drawing.Size(530, 66)
        Me.GroupBox3.Name = "GroupBox3"
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.Label8, Me.Label9, Me.TextBox1, Me.Label10, Me.TextBox2, Me.CheckBox1, Me.PictureBox3, Me.Label11, Me.TextBox3, Me.GroupBox2, Me.GroupBox4, Me.GroupBox3})
        '
        'Step 2: the rating scale (ten ratings; the first two always stay checked)
        '
        Me.Label13.Location = New System.Drawing.Point(12, 10)
        Me.Label13.Size = New System.Drawing.Size(530, 20)
        Me.Label13.Name = "Label13"
        Me.MenuItem1.Index = 0
        Me.MenuItem2.Index = 1
        Me.ScaleMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        Me.ColumnHeader1.Width = 500
        Me.ScaleView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ScaleView.CheckBoxes = True
        Me.ScaleView.FullRowSelect = True
        Me.ScaleView.HideSelection = False
        Me.ScaleView.LabelEdit = True
        Me.ScaleView.Location = New System.Drawing.Point(12, 34)
        Me.ScaleView.Size = New System.Drawing.Size(530, 280)
        Me.ScaleView.View = System.Windows.Forms.View.Details
        Me.ScaleView.Name = "ScaleView"
        For iItem As Integer = 1 To 10
            Me.ScaleView.Items.Add(iItem.ToString & ". ...")
        Next
        Me.btnReset.Location = New System.Drawing.Point(12, 322)
        Me.btnReset.Size = New System.Drawing.Size(160, 26)
        Me.btnReset.Name = "btnReset"
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label13, Me.ScaleView, Me.btnReset})
        '
        'Step 3: review (the right-hand labels go back to the step they describe)
        '
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label15.Location = New System.Drawing.Point(12, 8)
        Me.Label15.Size = New System.Drawing.Size(530, 22)
        Me.Label15.Name = "Label15"
        Dim iRow As Integer = 0
        For Each pair As System.Windows.Forms.Label() In New System.Windows.Forms.Label()() { _
                New System.Windows.Forms.Label() {Me.Label16, Me.Label25}, New System.Windows.Forms.Label() {Me.Label22, Me.Label31}, _
                New System.Windows.Forms.Label() {Me.Label21, Me.Label30}, New System.Windows.Forms.Label() {Me.Label20, Me.Label29}, _
                New System.Windows.Forms.Label() {Me.Label19, Me.Label28}, New System.Windows.Forms.Label() {Me.Label18, Me.Label27}, _
                New System.Windows.Forms.Label() {Me.Label17, Me.Label26}}
            pair(0).Location = New System.Drawing.Point(12, 40 + iRow * 30)
            pair(0).Size = New System.Drawing.Size(190, 26)
            pair(1).Location = New System.Drawing.Point(206, 40 + iRow * 30)
            pair(1).Size = New System.Drawing.Size(336, 26)
            pair(1).Cursor = System.Windows.Forms.Cursors.Hand
            pair(1).ForeColor = System.Drawing.Color.FromArgb(239, 150, 21)
            iRow += 1
        Next
        Me.Label24.Location = New System.Drawing.Point(12, 256)
        Me.Label24.Size = New System.Drawing.Size(530, 34)
        Me.Label24.Name = "Label24"
        Me.lblLoad.Location = New System.Drawing.Point(12, 296)
        Me.lblLoad.Size = New System.Drawing.Size(530, 18)
        Me.lblLoad.Visible = False
        Me.lblLoad.Name = "lblLoad"
        Me.PBar.Location = New System.Drawing.Point(12, 318)
        Me.PBar.Size = New System.Drawing.Size(530, 20)
        Me.PBar.Visible = False
        Me.PBar.Name = "PBar"
        Me.Panel4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label15, Me.Label16, Me.Label25, Me.Label22, Me.Label31, Me.Label21, Me.Label30, Me.Label20, Me.Label29, Me.Label19, Me.Label28, Me.Label18, Me.Label27, Me.Label17, Me.Label26, Me.Label24, Me.lblLoad, Me.PBar})
        '
        'Wizard buttons
        '
        Me.btnBack.Enabled = False
        Me.btnBack.Location = New System.Drawing.Point(256, 370)
        Me.btnBack.Size = New System.Drawing.Size(90, 28)
        Me.btnBack.Name = "btnBack"
        Me.btnNext.Location = New System.Drawing.Point(352, 370)
        Me.btnNext.Size = New System.Drawing.Size(90, 28)
        Me.btnNext.Name = "btnNext"
        Me.btnCancel.Location = New System.Drawing.Point(452, 370)
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.Name = "btnCancel"
        '
        'frmRanking
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(560, 410)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.Panel2, Me.Panel3, Me.Panel4, Me.btnBack, Me.btnNext, Me.btnCancel})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRanking"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TurningPoint - Ranking Wizard"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
