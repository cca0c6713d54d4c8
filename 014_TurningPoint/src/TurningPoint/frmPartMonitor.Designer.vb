Namespace TurningPoint
Partial Class frmPartMonitor
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents TpOrangePanel1 As TPOrangePanel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartMonitor))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlPart = New System.Windows.Forms.Panel
        Me.picPartX = New System.Windows.Forms.PictureBox
        Me.PartView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.splBottom = New System.Windows.Forms.Splitter
        Me.pnlInd = New System.Windows.Forms.Panel
        Me.picIndX = New System.Windows.Forms.PictureBox
        Me.IndView = New System.Windows.Forms.ListView
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.splTop = New System.Windows.Forms.Splitter
        Me.pnlQues = New System.Windows.Forms.Panel
        Me.imgNone = New System.Windows.Forms.PictureBox
        Me.lblNo = New System.Windows.Forms.Label
        Me.picQuesX = New System.Windows.Forms.PictureBox
        Me.QuesView = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.btnStopUpdate = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuQues = New System.Windows.Forms.MenuItem
        Me.mnuPart = New System.Windows.Forms.MenuItem
        Me.mnuInd = New System.Windows.Forms.MenuItem
        Me.lblAccumGrpPercent = New System.Windows.Forms.Label
        Me.tmrBeginUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.pnlPart.SuspendLayout()
        CType(Me.picPartX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInd.SuspendLayout()
        CType(Me.picIndX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlQues.SuspendLayout()
        CType(Me.imgNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picQuesX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.pnlPart)
        Me.Panel1.Controls.Add(Me.splBottom)
        Me.Panel1.Controls.Add(Me.pnlInd)
        Me.Panel1.Controls.Add(Me.splTop)
        Me.Panel1.Controls.Add(Me.pnlQues)
        Me.Panel1.Location = New System.Drawing.Point(16, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(742, 429)
        Me.Panel1.TabIndex = 8
        '
        'pnlPart
        '
        Me.pnlPart.BackColor = System.Drawing.Color.White
        Me.pnlPart.Controls.Add(Me.picPartX)
        Me.pnlPart.Controls.Add(Me.PartView)
        Me.pnlPart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPart.Location = New System.Drawing.Point(0, 121)
        Me.pnlPart.Name = "pnlPart"
        Me.pnlPart.Size = New System.Drawing.Size(740, 184)
        Me.pnlPart.TabIndex = 6
        '
        'picPartX
        '
        Me.picPartX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPartX.Image = CType(resources.GetObject("picPartX.Image"), System.Drawing.Image)
        Me.picPartX.Location = New System.Drawing.Point(721, 3)
        Me.picPartX.Name = "picPartX"
        Me.picPartX.Size = New System.Drawing.Size(12, 12)
        Me.picPartX.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPartX.TabIndex = 11
        Me.picPartX.TabStop = False
        '
        'PartView
        '
        Me.PartView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PartView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PartView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader9, Me.ColumnHeader3, Me.ColumnHeader10, Me.ColumnHeader13, Me.ColumnHeader5, Me.ColumnHeader4})
        Me.PartView.FullRowSelect = True
        Me.PartView.HideSelection = False
        Me.PartView.Location = New System.Drawing.Point(7, 17)
        Me.PartView.Name = "PartView"
        Me.PartView.Size = New System.Drawing.Size(726, 160)
        Me.PartView.TabIndex = 0
        Me.PartView.UseCompatibleStateImageBehavior = False
        Me.PartView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "First Name"
        Me.ColumnHeader1.Width = 134
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Last Name"
        Me.ColumnHeader9.Width = 133
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Device ID"
        Me.ColumnHeader3.Width = 104
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Overall %"
        Me.ColumnHeader10.Width = 72
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Tot Point Val"
        Me.ColumnHeader13.Width = 72
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Response Time"
        Me.ColumnHeader5.Width = 93
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Response"
        Me.ColumnHeader4.Width = 110
        '
        'splBottom
        '
        Me.splBottom.BackColor = System.Drawing.SystemColors.Control
        Me.splBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splBottom.Location = New System.Drawing.Point(0, 305)
        Me.splBottom.MinExtra = 75
        Me.splBottom.MinSize = 75
        Me.splBottom.Name = "splBottom"
        Me.splBottom.Size = New System.Drawing.Size(740, 2)
        Me.splBottom.TabIndex = 5
        Me.splBottom.TabStop = False
        '
        'pnlInd
        '
        Me.pnlInd.BackColor = System.Drawing.Color.White
        Me.pnlInd.Controls.Add(Me.picIndX)
        Me.pnlInd.Controls.Add(Me.IndView)
        Me.pnlInd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlInd.Location = New System.Drawing.Point(0, 307)
        Me.pnlInd.Name = "pnlInd"
        Me.pnlInd.Size = New System.Drawing.Size(740, 120)
        Me.pnlInd.TabIndex = 4
        '
        'picIndX
        '
        Me.picIndX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picIndX.Image = CType(resources.GetObject("picIndX.Image"), System.Drawing.Image)
        Me.picIndX.Location = New System.Drawing.Point(721, 3)
        Me.picIndX.Name = "picIndX"
        Me.picIndX.Size = New System.Drawing.Size(12, 12)
        Me.picIndX.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIndX.TabIndex = 11
        Me.picIndX.TabStop = False
        '
        'IndView
        '
        Me.IndView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IndView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IndView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader11, Me.ColumnHeader12})
        Me.IndView.FullRowSelect = True
        Me.IndView.HideSelection = False
        Me.IndView.Location = New System.Drawing.Point(7, 17)
        Me.IndView.Name = "IndView"
        Me.IndView.Size = New System.Drawing.Size(726, 96)
        Me.IndView.TabIndex = 9
        Me.IndView.UseCompatibleStateImageBehavior = False
        Me.IndView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Question"
        Me.ColumnHeader11.Width = 600
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Response"
        Me.ColumnHeader12.Width = 120
        '
        'splTop
        '
        Me.splTop.BackColor = System.Drawing.SystemColors.Control
        Me.splTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.splTop.Location = New System.Drawing.Point(0, 119)
        Me.splTop.MinExtra = 75
        Me.splTop.MinSize = 75
        Me.splTop.Name = "splTop"
        Me.splTop.Size = New System.Drawing.Size(740, 2)
        Me.splTop.TabIndex = 1
        Me.splTop.TabStop = False
        '
        'pnlQues
        '
        Me.pnlQues.BackColor = System.Drawing.Color.White
        Me.pnlQues.Controls.Add(Me.imgNone)
        Me.pnlQues.Controls.Add(Me.lblNo)
        Me.pnlQues.Controls.Add(Me.picQuesX)
        Me.pnlQues.Controls.Add(Me.QuesView)
        Me.pnlQues.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlQues.Location = New System.Drawing.Point(0, 0)
        Me.pnlQues.Name = "pnlQues"
        Me.pnlQues.Size = New System.Drawing.Size(740, 119)
        Me.pnlQues.TabIndex = 0
        '
        'imgNone
        '
        Me.imgNone.Image = CType(resources.GetObject("imgNone.Image"), System.Drawing.Image)
        Me.imgNone.Location = New System.Drawing.Point(11, 0)
        Me.imgNone.Name = "imgNone"
        Me.imgNone.Size = New System.Drawing.Size(16, 16)
        Me.imgNone.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgNone.TabIndex = 18
        Me.imgNone.TabStop = False
        '
        'lblNo
        '
        Me.lblNo.BackColor = System.Drawing.Color.White
        Me.lblNo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNo.ForeColor = System.Drawing.Color.Black
        Me.lblNo.Location = New System.Drawing.Point(29, 2)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(500, 15)
        Me.lblNo.TabIndex = 10
        Me.lblNo.Text = "No question data found."
        '
        'picQuesX
        '
        Me.picQuesX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picQuesX.Image = CType(resources.GetObject("picQuesX.Image"), System.Drawing.Image)
        Me.picQuesX.Location = New System.Drawing.Point(721, 3)
        Me.picQuesX.Name = "picQuesX"
        Me.picQuesX.Size = New System.Drawing.Size(12, 12)
        Me.picQuesX.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picQuesX.TabIndex = 10
        Me.picQuesX.TabStop = False
        '
        'QuesView
        '
        Me.QuesView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuesView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QuesView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader14})
        Me.QuesView.FullRowSelect = True
        Me.QuesView.HideSelection = False
        Me.QuesView.Location = New System.Drawing.Point(7, 17)
        Me.QuesView.MultiSelect = False
        Me.QuesView.Name = "QuesView"
        Me.QuesView.Size = New System.Drawing.Size(726, 95)
        Me.QuesView.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.QuesView, "Click on a question to view individual results")
        Me.QuesView.UseCompatibleStateImageBehavior = False
        Me.QuesView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Question"
        Me.ColumnHeader6.Width = 535
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Overall % Correct"
        Me.ColumnHeader7.Width = 99
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Tot Point Val"
        Me.ColumnHeader14.Width = 74
        '
        'btnStopUpdate
        '
        Me.btnStopUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStopUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStopUpdate.Location = New System.Drawing.Point(550, 463)
        Me.btnStopUpdate.Name = "btnStopUpdate"
        Me.btnStopUpdate.Size = New System.Drawing.Size(140, 24)
        Me.btnStopUpdate.TabIndex = 2
        Me.btnStopUpdate.Text = "Stop Update"
        Me.btnStopUpdate.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(263, 468)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(281, 14)
        Me.ProgressBar1.TabIndex = 0
        Me.ProgressBar1.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(729, 482)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Visible = False
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(693, 463)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(67, 24)
        Me.btnSelect.TabIndex = 9
        Me.btnSelect.Text = "Done"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuQues, Me.mnuPart, Me.mnuInd})
        Me.MenuItem1.Text = "View"
        '
        'mnuQues
        '
        Me.mnuQues.Checked = True
        Me.mnuQues.Index = 0
        Me.mnuQues.Text = "Question View"
        '
        'mnuPart
        '
        Me.mnuPart.Checked = True
        Me.mnuPart.Index = 1
        Me.mnuPart.Text = "Participant View"
        '
        'mnuInd
        '
        Me.mnuInd.Checked = True
        Me.mnuInd.Index = 2
        Me.mnuInd.Text = "Individual Detail View"
        '
        'lblAccumGrpPercent
        '
        Me.lblAccumGrpPercent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAccumGrpPercent.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccumGrpPercent.Location = New System.Drawing.Point(7, 467)
        Me.lblAccumGrpPercent.Name = "lblAccumGrpPercent"
        Me.lblAccumGrpPercent.Size = New System.Drawing.Size(250, 14)
        Me.lblAccumGrpPercent.TabIndex = 11
        Me.lblAccumGrpPercent.Text = "Accumulated group percent:"
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(774, 457)
        Me.TpOrangePanel1.TabIndex = 12
        '
        'frmPartMonitor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(774, 495)
        Me.Controls.Add(Me.lblAccumGrpPercent)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnStopUpdate)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 500)
        Me.Name = "frmPartMonitor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TurningPoint - Participant Monitor"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.pnlPart.ResumeLayout(False)
        Me.pnlPart.PerformLayout()
        CType(Me.picPartX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInd.ResumeLayout(False)
        Me.pnlInd.PerformLayout()
        CType(Me.picIndX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlQues.ResumeLayout(False)
        Me.pnlQues.PerformLayout()
        CType(Me.imgNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picQuesX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents lblNo As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents QuesView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlPart As System.Windows.Forms.Panel
    Friend WithEvents PartView As System.Windows.Forms.ListView
    Friend WithEvents pnlInd As System.Windows.Forms.Panel
    Friend WithEvents IndView As System.Windows.Forms.ListView
    Friend WithEvents pnlQues As System.Windows.Forms.Panel
    Friend WithEvents splBottom As System.Windows.Forms.Splitter
    Friend WithEvents splTop As System.Windows.Forms.Splitter
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents picQuesX As System.Windows.Forms.PictureBox
    Friend WithEvents picPartX As System.Windows.Forms.PictureBox
    Friend WithEvents picIndX As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuQues As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInd As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblAccumGrpPercent As System.Windows.Forms.Label
    Friend WithEvents imgNone As System.Windows.Forms.PictureBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnStopUpdate As System.Windows.Forms.Button
    Friend WithEvents tmrBeginUpdate As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

#End Region

End Class
End Namespace
