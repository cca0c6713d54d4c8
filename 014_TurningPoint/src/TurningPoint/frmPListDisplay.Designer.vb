Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPListDisplay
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle3 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle5 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle6 = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPListDisplay))
        Me.tmrPageChange = New System.Windows.Forms.Timer(Me.components)
        Me.PListToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.pnlPListDisplay = New System.Windows.Forms.Panel
        Me.btnBack = New TurningPoint.TPButton
        Me.btnForward = New TurningPoint.TPButton
        Me.btnPlay = New TurningPoint.TPButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblError = New System.Windows.Forms.Label
        Me.dgvPListDisplay = New System.Windows.Forms.DataGridView
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDevID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFill = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colName2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDevID2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TpOrangePanel1.SuspendLayout()
        Me.pnlPListDisplay.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvPListDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrPageChange
        '
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Controls.Add(Me.pnlPListDisplay)
        Me.TpOrangePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(937, 581)
        Me.TpOrangePanel1.TabIndex = 72
        '
        'pnlPListDisplay
        '
        Me.pnlPListDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPListDisplay.BackColor = System.Drawing.Color.White
        Me.pnlPListDisplay.Controls.Add(Me.btnBack)
        Me.pnlPListDisplay.Controls.Add(Me.btnForward)
        Me.pnlPListDisplay.Controls.Add(Me.btnPlay)
        Me.pnlPListDisplay.Controls.Add(Me.Panel1)
        Me.pnlPListDisplay.Controls.Add(Me.dgvPListDisplay)
        Me.pnlPListDisplay.Location = New System.Drawing.Point(14, 12)
        Me.pnlPListDisplay.Name = "pnlPListDisplay"
        Me.pnlPListDisplay.Size = New System.Drawing.Size(911, 552)
        Me.pnlPListDisplay.TabIndex = 71
        '
        'btnBack
        '
        Me.btnBack.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnBack.AutoAdjustImageColor = True
        Me.btnBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBack.ButtonText = Nothing
        Me.btnBack.DefaultImageColor = TurningPoint.DefaultImageColor.Black
        Me.btnBack.DropDownContextMenuStrip = Nothing
        Me.btnBack.Image = My.Resources.Resources.RegBackward
        Me.btnBack.Location = New System.Drawing.Point(373, 498)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Selected = False
        Me.btnBack.ShowFocus = True
        Me.btnBack.Size = New System.Drawing.Size(53, 47)
        Me.btnBack.TabIndex = 1
        Me.btnBack.Toggleable = False
        '
        'btnForward
        '
        Me.btnForward.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnForward.AutoAdjustImageColor = True
        Me.btnForward.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnForward.ButtonText = Nothing
        Me.btnForward.DefaultImageColor = TurningPoint.DefaultImageColor.Black
        Me.btnForward.DropDownContextMenuStrip = Nothing
        Me.btnForward.Image = My.Resources.Resources.RegForward
        Me.btnForward.Location = New System.Drawing.Point(494, 497)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Selected = False
        Me.btnForward.ShowFocus = True
        Me.btnForward.Size = New System.Drawing.Size(53, 47)
        Me.btnForward.TabIndex = 73
        Me.btnForward.Toggleable = False
        '
        'btnPlay
        '
        Me.btnPlay.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnPlay.AutoAdjustImageColor = True
        Me.btnPlay.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPlay.ButtonText = Nothing
        Me.btnPlay.DefaultImageColor = TurningPoint.DefaultImageColor.Black
        Me.btnPlay.DropDownContextMenuStrip = Nothing
        Me.btnPlay.Image = My.Resources.Resources.CyclePlay
        Me.btnPlay.Location = New System.Drawing.Point(435, 497)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Selected = False
        Me.btnPlay.ShowFocus = True
        Me.btnPlay.Size = New System.Drawing.Size(53, 47)
        Me.btnPlay.TabIndex = 72
        Me.btnPlay.Toggleable = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.lblError)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(911, 552)
        Me.Panel1.TabIndex = 76
        '
        'lblError
        '
        Me.lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(31, 29)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(1087, 37)
        Me.lblError.TabIndex = 0
        Me.lblError.Text = "Anonymous List"
        '
        'dgvPListDisplay
        '
        Me.dgvPListDisplay.AllowUserToAddRows = False
        Me.dgvPListDisplay.AllowUserToDeleteRows = False
        Me.dgvPListDisplay.AllowUserToResizeColumns = False
        Me.dgvPListDisplay.AllowUserToResizeRows = False
        Me.dgvPListDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPListDisplay.BackgroundColor = System.Drawing.Color.White
        Me.dgvPListDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPListDisplay.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPListDisplay.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPListDisplay.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colDevID, Me.colFill, Me.colName2, Me.colDevID2})
        Me.dgvPListDisplay.Location = New System.Drawing.Point(1, 20)
        Me.dgvPListDisplay.MultiSelect = False
        Me.dgvPListDisplay.Name = "dgvPListDisplay"
        Me.dgvPListDisplay.ReadOnly = True
        Me.dgvPListDisplay.RowHeadersVisible = False
        Me.dgvPListDisplay.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvPListDisplay.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvPListDisplay.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvPListDisplay.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.White
        Me.dgvPListDisplay.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvPListDisplay.RowTemplate.Height = 40
        Me.dgvPListDisplay.RowTemplate.ReadOnly = True
        Me.dgvPListDisplay.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPListDisplay.ShowCellErrors = False
        Me.dgvPListDisplay.ShowCellToolTips = False
        Me.dgvPListDisplay.ShowEditingIcon = False
        Me.dgvPListDisplay.ShowRowErrors = False
        Me.dgvPListDisplay.Size = New System.Drawing.Size(910, 472)
        Me.dgvPListDisplay.TabIndex = 75
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.colName.DefaultCellStyle = DataGridViewCellStyle2
        Me.colName.HeaderText = "Name"
        Me.colName.MinimumWidth = 10
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colName.Width = 229
        '
        'colDevID
        '
        Me.colDevID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.colDevID.DefaultCellStyle = DataGridViewCellStyle3
        Me.colDevID.HeaderText = "Device ID"
        Me.colDevID.MinimumWidth = 10
        Me.colDevID.Name = "colDevID"
        Me.colDevID.ReadOnly = True
        Me.colDevID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colDevID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colDevID.Width = 229
        '
        'colFill
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.colFill.DefaultCellStyle = DataGridViewCellStyle4
        Me.colFill.HeaderText = ""
        Me.colFill.Name = "colFill"
        Me.colFill.ReadOnly = True
        Me.colFill.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colFill.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colFill.Width = 229
        '
        'colName2
        '
        Me.colName2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.colName2.DefaultCellStyle = DataGridViewCellStyle5
        Me.colName2.HeaderText = "Name"
        Me.colName2.MinimumWidth = 10
        Me.colName2.Name = "colName2"
        Me.colName2.ReadOnly = True
        Me.colName2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colName2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colName2.Width = 229
        '
        'colDevID2
        '
        Me.colDevID2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.colDevID2.DefaultCellStyle = DataGridViewCellStyle6
        Me.colDevID2.HeaderText = "Device ID"
        Me.colDevID2.MinimumWidth = 10
        Me.colDevID2.Name = "colDevID2"
        Me.colDevID2.ReadOnly = True
        Me.colDevID2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colDevID2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colDevID2.Width = 229
        '
        'frmPListDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(937, 581)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(945, 608)
        Me.Name = "frmPListDisplay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmPListDisplay"
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.pnlPListDisplay.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgvPListDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPListDisplay As System.Windows.Forms.Panel
    Friend WithEvents btnPlay As TurningPoint.TPButton
    Friend WithEvents btnForward As TurningPoint.TPButton
    Friend WithEvents dgvPListDisplay As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents tmrPageChange As System.Windows.Forms.Timer
    Friend WithEvents btnBack As TurningPoint.TPButton
    Friend WithEvents PListToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDevID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFill As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDevID2 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
