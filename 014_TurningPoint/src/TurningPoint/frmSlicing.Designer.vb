Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSlicing
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblNo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents QuesView As System.Windows.Forms.TreeView
    Friend WithEvents tmrDim As System.Windows.Forms.Timer
    Friend WithEvents optQuestion As System.Windows.Forms.RadioButton
    Friend WithEvents optGroups As System.Windows.Forms.RadioButton
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
    Friend WithEvents lstGroups As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSlicing))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.lblNo = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.QuesView = New System.Windows.Forms.TreeView
        Me.lstGroups = New System.Windows.Forms.ListBox
        Me.tmrDim = New System.Windows.Forms.Timer(Me.components)
        Me.optQuestion = New System.Windows.Forms.RadioButton
        Me.optGroups = New System.Windows.Forms.RadioButton
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(340, 308)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'btnSelect
        '
        Me.btnSelect.Enabled = False
        Me.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(420, 308)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(74, 24)
        Me.btnSelect.TabIndex = 5
        Me.btnSelect.Text = "Select"
        '
        'lblNo
        '
        Me.lblNo.BackColor = System.Drawing.SystemColors.Window
        Me.lblNo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNo.Location = New System.Drawing.Point(20, 136)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(444, 23)
        Me.lblNo.TabIndex = 1
        Me.lblNo.Text = "No question data was found."
        Me.lblNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNo.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "tp08.bmp")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.lblNo)
        Me.Panel1.Controls.Add(Me.QuesView)
        Me.Panel1.Controls.Add(Me.lstGroups)
        Me.Panel1.Location = New System.Drawing.Point(18, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(489, 296)
        Me.Panel1.TabIndex = 7
        '
        'QuesView
        '
        Me.QuesView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QuesView.ImageIndex = 0
        Me.QuesView.ImageList = Me.ImageList1
        Me.QuesView.Location = New System.Drawing.Point(7, 7)
        Me.QuesView.Name = "QuesView"
        Me.QuesView.SelectedImageIndex = 0
        Me.QuesView.Size = New System.Drawing.Size(469, 280)
        Me.QuesView.TabIndex = 2
        '
        'lstGroups
        '
        Me.lstGroups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstGroups.Location = New System.Drawing.Point(7, 7)
        Me.lstGroups.Name = "lstGroups"
        Me.lstGroups.Size = New System.Drawing.Size(469, 275)
        Me.lstGroups.TabIndex = 3
        Me.lstGroups.Visible = False
        '
        'tmrDim
        '
        Me.tmrDim.Interval = 500
        '
        'optQuestion
        '
        Me.optQuestion.Checked = True
        Me.optQuestion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optQuestion.Location = New System.Drawing.Point(26, 308)
        Me.optQuestion.Name = "optQuestion"
        Me.optQuestion.Size = New System.Drawing.Size(120, 31)
        Me.optQuestion.TabIndex = 8
        Me.optQuestion.TabStop = True
        Me.optQuestion.Text = "Question Data"
        Me.optQuestion.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'optGroups
        '
        Me.optGroups.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optGroups.Location = New System.Drawing.Point(152, 308)
        Me.optGroups.Name = "optGroups"
        Me.optGroups.Size = New System.Drawing.Size(151, 31)
        Me.optGroups.TabIndex = 9
        Me.optGroups.Text = "Participant Groups"
        Me.optGroups.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(518, 351)
        Me.TpOrangePanel1.TabIndex = 10
        '
        'frmSlicing
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(518, 351)
        Me.ControlBox = False
        Me.Controls.Add(Me.optGroups)
        Me.Controls.Add(Me.optQuestion)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSlicing"
        Me.ShowInTaskbar = False
        Me.Text = "TurningPoint - Data Slicing"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
