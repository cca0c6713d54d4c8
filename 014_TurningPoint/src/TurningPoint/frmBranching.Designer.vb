Namespace TurningPoint
Partial Class frmBranching
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblSlides As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cboSlides As System.Windows.Forms.ComboBox
    Friend WithEvents cboItem As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents cboCondition As System.Windows.Forms.ComboBox
    Friend WithEvents cboComparison As System.Windows.Forms.ComboBox
    Friend WithEvents cboLogical As System.Windows.Forms.ComboBox
    Friend WithEvents cboAllSlides As System.Windows.Forms.ComboBox
    Friend WithEvents BranchView As System.Windows.Forms.ListView
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBranching))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnDone = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cboSlides = New System.Windows.Forms.ComboBox
        Me.lblSlides = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.cboCondition = New System.Windows.Forms.ComboBox
        Me.cboComparison = New System.Windows.Forms.ComboBox
        Me.cboItem = New System.Windows.Forms.ComboBox
        Me.cboLogical = New System.Windows.Forms.ComboBox
        Me.cboAllSlides = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.BranchView = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnRemove = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.btnAdd = New System.Windows.Forms.Button
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnDone)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 443)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(739, 42)
        Me.Panel1.TabIndex = 11
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Location = New System.Drawing.Point(652, 9)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 6
        Me.btnDone.Text = "Done"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.cboSlides)
        Me.Panel2.Controls.Add(Me.lblSlides)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(734, 41)
        Me.Panel2.TabIndex = 12
        '
        'cboSlides
        '
        Me.cboSlides.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSlides.Enabled = False
        Me.cboSlides.Location = New System.Drawing.Point(148, 8)
        Me.cboSlides.Name = "cboSlides"
        Me.cboSlides.Size = New System.Drawing.Size(575, 21)
        Me.cboSlides.TabIndex = 0
        '
        'lblSlides
        '
        Me.lblSlides.Location = New System.Drawing.Point(7, 5)
        Me.lblSlides.Name = "lblSlides"
        Me.lblSlides.Size = New System.Drawing.Size(135, 30)
        Me.lblSlides.TabIndex = 4
        Me.lblSlides.Text = "Selected Slide:"
        Me.lblSlides.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(7, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(135, 30)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Define Condition:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(663, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 30)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Value"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(533, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 30)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Condition"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(400, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(131, 30)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Comparison Operator"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(285, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 30)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Branch Item"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(164, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 30)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Logical Operator"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtValue
        '
        Me.txtValue.Enabled = False
        Me.txtValue.Location = New System.Drawing.Point(666, 34)
        Me.txtValue.MaxLength = 6
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(57, 20)
        Me.txtValue.TabIndex = 19
        '
        'cboCondition
        '
        Me.cboCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCondition.Enabled = False
        Me.cboCondition.Items.AddRange(New Object() {"None", "Responses", "Percentage", "Majority"})
        Me.cboCondition.Location = New System.Drawing.Point(543, 34)
        Me.cboCondition.Name = "cboCondition"
        Me.cboCondition.Size = New System.Drawing.Size(119, 21)
        Me.cboCondition.TabIndex = 18
        '
        'cboComparison
        '
        Me.cboComparison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComparison.Enabled = False
        Me.cboComparison.Items.AddRange(New Object() {"None", ">", "<", "=", "<>", ">=", "<="})
        Me.cboComparison.Location = New System.Drawing.Point(408, 34)
        Me.cboComparison.Name = "cboComparison"
        Me.cboComparison.Size = New System.Drawing.Size(131, 21)
        Me.cboComparison.TabIndex = 17
        '
        'cboItem
        '
        Me.cboItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboItem.Enabled = False
        Me.cboItem.Items.AddRange(New Object() {"Answer 1", "Answer 2", "Answer 3", "Answer 4"})
        Me.cboItem.Location = New System.Drawing.Point(291, 34)
        Me.cboItem.Name = "cboItem"
        Me.cboItem.Size = New System.Drawing.Size(112, 21)
        Me.cboItem.TabIndex = 16
        '
        'cboLogical
        '
        Me.cboLogical.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLogical.Enabled = False
        Me.cboLogical.Items.AddRange(New Object() {"None", "AND", "OR"})
        Me.cboLogical.Location = New System.Drawing.Point(148, 34)
        Me.cboLogical.Name = "cboLogical"
        Me.cboLogical.Size = New System.Drawing.Size(139, 21)
        Me.cboLogical.TabIndex = 15
        '
        'cboAllSlides
        '
        Me.cboAllSlides.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAllSlides.Enabled = False
        Me.cboAllSlides.Location = New System.Drawing.Point(148, 9)
        Me.cboAllSlides.Name = "cboAllSlides"
        Me.cboAllSlides.Size = New System.Drawing.Size(575, 21)
        Me.cboAllSlides.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 30)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Branch to Slide:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BranchView
        '
        Me.BranchView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BranchView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.BranchView.FullRowSelect = True
        Me.BranchView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.BranchView.HideSelection = False
        Me.BranchView.Location = New System.Drawing.Point(8, 26)
        Me.BranchView.Name = "BranchView"
        Me.BranchView.Size = New System.Drawing.Size(715, 111)
        Me.BranchView.SmallImageList = Me.ImageList1
        Me.BranchView.TabIndex = 13
        Me.BranchView.UseCompatibleStateImageBehavior = False
        Me.BranchView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Logical Operator"
        Me.ColumnHeader3.Width = 96
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Branch Item"
        Me.ColumnHeader4.Width = 131
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Comparison Operator"
        Me.ColumnHeader5.Width = 140
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Condition"
        Me.ColumnHeader6.Width = 146
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Slide Index"
        Me.ColumnHeader7.Width = 99
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'lblDisplay
        '
        Me.lblDisplay.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplay.ForeColor = System.Drawing.Color.White
        Me.lblDisplay.Location = New System.Drawing.Point(4, 381)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(733, 59)
        Me.lblDisplay.TabIndex = 14
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.btnRemove)
        Me.Panel3.Controls.Add(Me.BranchView)
        Me.Panel3.Location = New System.Drawing.Point(3, 200)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(734, 178)
        Me.Panel3.TabIndex = 15
        '
        'btnRemove
        '
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Location = New System.Drawing.Point(649, 144)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(74, 24)
        Me.btnRemove.TabIndex = 39
        Me.btnRemove.Text = "Remove"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.btnAdd)
        Me.Panel4.Controls.Add(Me.cboAllSlides)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Location = New System.Drawing.Point(3, 124)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(734, 73)
        Me.Panel4.TabIndex = 16
        '
        'btnAdd
        '
        Me.btnAdd.Enabled = False
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(649, 39)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(74, 24)
        Me.btnAdd.TabIndex = 40
        Me.btnAdd.Text = "Add"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.cboCondition)
        Me.Panel5.Controls.Add(Me.cboComparison)
        Me.Panel5.Controls.Add(Me.cboItem)
        Me.Panel5.Controls.Add(Me.cboLogical)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.txtValue)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Controls.Add(Me.Label2)
        Me.Panel5.Location = New System.Drawing.Point(3, 47)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(734, 74)
        Me.Panel5.TabIndex = 17
        '
        'frmBranching
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(739, 485)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBranching"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DraleZa - Conditional Branching"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
