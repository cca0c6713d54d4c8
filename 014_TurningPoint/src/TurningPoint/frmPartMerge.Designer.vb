Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPartMerge
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartMerge))
        Me.tvColumns = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnMerge = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnExit = New System.Windows.Forms.Button
        Me.pBar = New System.Windows.Forms.ProgressBar
        Me.optPts = New System.Windows.Forms.RadioButton
        Me.optPerc = New System.Windows.Forms.RadioButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblAdd = New System.Windows.Forms.Label
        Me.txtColumn = New System.Windows.Forms.TextBox
        Me.btnColumn = New System.Windows.Forms.Button
        Me.tbrAddRemove = New System.Windows.Forms.ToolBar
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.lblCommon = New System.Windows.Forms.Label
        Me.cboFields = New System.Windows.Forms.ComboBox
        Me.lvSessions = New System.Windows.Forms.ListView
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvColumns
        '
        Me.tvColumns.AllowDrop = True
        Me.tvColumns.HideSelection = False
        Me.tvColumns.ImageIndex = 7
        Me.tvColumns.ImageList = Me.ImageList1
        Me.tvColumns.Location = New System.Drawing.Point(12, 86)
        Me.tvColumns.Name = "tvColumns"
        Me.tvColumns.SelectedImageIndex = 7
        Me.tvColumns.Size = New System.Drawing.Size(305, 242)
        Me.tvColumns.TabIndex = 6
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        Me.ImageList2.Images.SetKeyName(2, "")
        Me.ImageList2.Images.SetKeyName(3, "")
        Me.ImageList2.Images.SetKeyName(4, "")
        Me.ImageList2.Images.SetKeyName(5, "")
        Me.ImageList2.Images.SetKeyName(6, "")
        Me.ImageList2.Images.SetKeyName(7, "OPEN.BMP")
        '
        'btnMerge
        '
        Me.btnMerge.BackColor = System.Drawing.SystemColors.Control
        Me.btnMerge.Location = New System.Drawing.Point(627, 8)
        Me.btnMerge.Name = "btnMerge"
        Me.btnMerge.Size = New System.Drawing.Size(88, 24)
        Me.btnMerge.TabIndex = 9
        Me.btnMerge.Text = "Mrg"
        Me.btnMerge.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnExit)
        Me.Panel1.Controls.Add(Me.pBar)
        Me.Panel1.Controls.Add(Me.btnMerge)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 391)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(727, 42)
        Me.Panel1.TabIndex = 15
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.SystemColors.Control
        Me.btnExit.Location = New System.Drawing.Point(529, 8)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(92, 24)
        Me.btnExit.TabIndex = 13
        Me.btnExit.Text = "EXIT"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'pBar
        '
        Me.pBar.Location = New System.Drawing.Point(212, 15)
        Me.pBar.Name = "pBar"
        Me.pBar.Size = New System.Drawing.Size(300, 11)
        Me.pBar.TabIndex = 12
        '
        'optPts
        '
        Me.optPts.Location = New System.Drawing.Point(531, 63)
        Me.optPts.Name = "optPts"
        Me.optPts.Size = New System.Drawing.Size(138, 17)
        Me.optPts.TabIndex = 8
        Me.optPts.TabStop = True
        Me.optPts.Text = "Pts"
        Me.optPts.UseVisualStyleBackColor = True
        '
        'optPerc
        '
        Me.optPerc.Checked = True
        Me.optPerc.Location = New System.Drawing.Point(365, 63)
        Me.optPerc.Name = "optPerc"
        Me.optPerc.Size = New System.Drawing.Size(160, 17)
        Me.optPerc.TabIndex = 7
        Me.optPerc.TabStop = True
        Me.optPerc.Text = "%"
        Me.optPerc.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel2.Controls.Add(Me.lblAdd)
        Me.Panel2.Controls.Add(Me.txtColumn)
        Me.Panel2.Controls.Add(Me.btnColumn)
        Me.Panel2.Controls.Add(Me.tbrAddRemove)
        Me.Panel2.Controls.Add(Me.optPts)
        Me.Panel2.Controls.Add(Me.lblCommon)
        Me.Panel2.Controls.Add(Me.optPerc)
        Me.Panel2.Controls.Add(Me.cboFields)
        Me.Panel2.Controls.Add(Me.lvSessions)
        Me.Panel2.Controls.Add(Me.tvColumns)
        Me.Panel2.Location = New System.Drawing.Point(22, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(682, 354)
        Me.Panel2.TabIndex = 10
        '
        'lblAdd
        '
        Me.lblAdd.AutoEllipsis = True
        Me.lblAdd.Location = New System.Drawing.Point(11, 1)
        Me.lblAdd.Name = "lblAdd"
        Me.lblAdd.Size = New System.Drawing.Size(500, 25)
        Me.lblAdd.TabIndex = 38
        Me.lblAdd.Text = "Add Column blah blah blah"
        '
        'txtColumn
        '
        Me.txtColumn.Location = New System.Drawing.Point(12, 28)
        Me.txtColumn.Name = "txtColumn"
        Me.txtColumn.Size = New System.Drawing.Size(305, 20)
        Me.txtColumn.TabIndex = 36
        '
        'btnColumn
        '
        Me.btnColumn.BackColor = System.Drawing.SystemColors.Control
        Me.btnColumn.Location = New System.Drawing.Point(323, 26)
        Me.btnColumn.Name = "btnColumn"
        Me.btnColumn.Size = New System.Drawing.Size(118, 24)
        Me.btnColumn.TabIndex = 37
        Me.btnColumn.Text = "Add Col"
        Me.btnColumn.UseVisualStyleBackColor = False
        '
        'tbrAddRemove
        '
        Me.tbrAddRemove.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrAddRemove.AutoSize = False
        Me.tbrAddRemove.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton5, Me.ToolBarButton6, Me.ToolBarButton2, Me.ToolBarButton1})
        Me.tbrAddRemove.Divider = False
        Me.tbrAddRemove.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrAddRemove.DropDownArrows = True
        Me.tbrAddRemove.ImageList = Me.ImageList2
        Me.tbrAddRemove.Location = New System.Drawing.Point(327, 162)
        Me.tbrAddRemove.Name = "tbrAddRemove"
        Me.tbrAddRemove.ShowToolTips = True
        Me.tbrAddRemove.Size = New System.Drawing.Size(28, 93)
        Me.tbrAddRemove.TabIndex = 35
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 5
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.ToolTipText = "Add the selected standard"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 6
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.ToolTipText = "Remove the selected standard"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 7
        Me.ToolBarButton2.Name = "ToolBarButton2"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 4
        Me.ToolBarButton1.Name = "ToolBarButton1"
        '
        'lblCommon
        '
        Me.lblCommon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCommon.Location = New System.Drawing.Point(518, 1)
        Me.lblCommon.Name = "lblCommon"
        Me.lblCommon.Size = New System.Drawing.Size(161, 32)
        Me.lblCommon.TabIndex = 14
        Me.lblCommon.Text = "Fields"
        Me.lblCommon.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cboFields
        '
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFields.FormattingEnabled = True
        Me.cboFields.Location = New System.Drawing.Point(521, 36)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.Size = New System.Drawing.Size(138, 21)
        Me.cboFields.Sorted = True
        Me.cboFields.TabIndex = 5
        '
        'lvSessions
        '
        Me.lvSessions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvSessions.HideSelection = False
        Me.lvSessions.Location = New System.Drawing.Point(364, 86)
        Me.lvSessions.Name = "lvSessions"
        Me.lvSessions.Size = New System.Drawing.Size(305, 242)
        Me.lvSessions.SmallImageList = Me.ImageList1
        Me.lvSessions.TabIndex = 2
        Me.lvSessions.UseCompatibleStateImageBehavior = False
        Me.lvSessions.View = System.Windows.Forms.View.List
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(727, 393)
        Me.TpOrangePanel1.TabIndex = 16
        '
        'frmPartMerge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(727, 433)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPartMerge"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Part Merge"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvColumns As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnMerge As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lvSessions As System.Windows.Forms.ListView
    Friend WithEvents optPts As System.Windows.Forms.RadioButton
    Friend WithEvents optPerc As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblCommon As System.Windows.Forms.Label
    Friend WithEvents cboFields As System.Windows.Forms.ComboBox
    Friend WithEvents pBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents tbrAddRemove As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblAdd As System.Windows.Forms.Label
    Friend WithEvents txtColumn As System.Windows.Forms.TextBox
    Friend WithEvents btnColumn As System.Windows.Forms.Button
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
End Class
End Namespace
