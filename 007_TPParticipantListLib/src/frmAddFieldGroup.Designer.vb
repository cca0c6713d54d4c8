<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddFieldGroup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.cboName = New System.Windows.Forms.ComboBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lblTeam = New System.Windows.Forms.Label
        Me.lvNew = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Controls.Add(Me.lblTitle)
        Me.TpOrangePanel1.Controls.Add(Me.lblName)
        Me.TpOrangePanel1.Controls.Add(Me.cboName)
        Me.TpOrangePanel1.Controls.Add(Me.btnAdd)
        Me.TpOrangePanel1.Controls.Add(Me.lblTeam)
        Me.TpOrangePanel1.Controls.Add(Me.lvNew)
        Me.TpOrangePanel1.Controls.Add(Me.btnRemove)
        Me.TpOrangePanel1.Controls.Add(Me.btnOk)
        Me.TpOrangePanel1.Controls.Add(Me.btnCancel)
        Me.TpOrangePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(400, 340)
        Me.TpOrangePanel1.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(15, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(370, 28)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Add Field"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Location = New System.Drawing.Point(15, 45)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(370, 16)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "Add a custom field"
        '
        'cboName
        '
        Me.cboName.Location = New System.Drawing.Point(15, 64)
        Me.cboName.Name = "cboName"
        Me.cboName.Size = New System.Drawing.Size(284, 21)
        Me.cboName.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.White
        Me.btnAdd.Location = New System.Drawing.Point(305, 63)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(80, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'lblTeam
        '
        Me.lblTeam.BackColor = System.Drawing.Color.Transparent
        Me.lblTeam.Location = New System.Drawing.Point(15, 95)
        Me.lblTeam.Name = "lblTeam"
        Me.lblTeam.Size = New System.Drawing.Size(370, 16)
        Me.lblTeam.TabIndex = 4
        Me.lblTeam.Text = "Include in Team Competition"
        Me.lblTeam.Visible = False
        '
        'lvNew
        '
        Me.lvNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvNew.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName})
        Me.lvNew.FullRowSelect = True
        Me.lvNew.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvNew.HideSelection = False
        Me.lvNew.Location = New System.Drawing.Point(15, 114)
        Me.lvNew.Name = "lvNew"
        Me.lvNew.Size = New System.Drawing.Size(284, 170)
        Me.lvNew.TabIndex = 5
        Me.lvNew.UseCompatibleStateImageBehavior = False
        Me.lvNew.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = ""
        Me.colName.Width = 260
        '
        'btnRemove
        '
        Me.btnRemove.BackColor = System.Drawing.Color.White
        Me.btnRemove.Location = New System.Drawing.Point(305, 114)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(80, 23)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(219, 298)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 30)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(305, 298)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'frmAddFieldGroup
        '
        Me.AcceptButton = Me.btnAdd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(400, 340)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = My.Resources.TPIcon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddFieldGroup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Field"
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents cboName As System.Windows.Forms.ComboBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lblTeam As System.Windows.Forms.Label
    Friend WithEvents lvNew As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
