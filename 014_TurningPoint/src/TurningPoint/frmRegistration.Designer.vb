Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistration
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
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegistration))
        Me.tmrPageChange = New System.Windows.Forms.Timer(Me.components)
        Me.RegisterToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.btnForward = New TPButton
        Me.btnCycle = New TPButton
        Me.pnlError = New System.Windows.Forms.Panel
        Me.lblError = New System.Windows.Forms.Label
        Me.btnBack = New TPButton
        Me.dgvRegistration = New System.Windows.Forms.DataGridView
        Me.colRegNum = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDevID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblPartRegister = New System.Windows.Forms.Label
        Me.btnRegistration = New System.Windows.Forms.Button
        Me.lblPartCount = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnLoad = New System.Windows.Forms.Button
        Me.TpOrangePanel1.SuspendLayout()
        Me.pnlError.SuspendLayout()
        CType(Me.dgvRegistration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrPageChange
        '
        '
        'RegisterToolTip
        '
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Controls.Add(Me.btnForward)
        Me.TpOrangePanel1.Controls.Add(Me.btnCycle)
        Me.TpOrangePanel1.Controls.Add(Me.pnlError)
        Me.TpOrangePanel1.Controls.Add(Me.btnBack)
        Me.TpOrangePanel1.Controls.Add(Me.dgvRegistration)
        Me.TpOrangePanel1.Controls.Add(Me.lblPartRegister)
        Me.TpOrangePanel1.Controls.Add(Me.btnRegistration)
        Me.TpOrangePanel1.Controls.Add(Me.lblPartCount)
        Me.TpOrangePanel1.Controls.Add(Me.btnSave)
        Me.TpOrangePanel1.Controls.Add(Me.btnLoad)
        Me.TpOrangePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(937, 581)
        Me.TpOrangePanel1.TabIndex = 72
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
        Me.btnForward.Location = New System.Drawing.Point(498, 515)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Selected = False
        Me.btnForward.ShowFocus = True
        Me.btnForward.Size = New System.Drawing.Size(45, 47)
        Me.btnForward.TabIndex = 87
        Me.btnForward.Toggleable = False
        '
        'btnCycle
        '
        Me.btnCycle.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCycle.AutoAdjustImageColor = True
        Me.btnCycle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCycle.ButtonText = Nothing
        Me.btnCycle.DefaultImageColor = TurningPoint.DefaultImageColor.Black
        Me.btnCycle.DropDownContextMenuStrip = Nothing
        Me.btnCycle.Image = My.Resources.Resources.CyclePlay
        Me.btnCycle.Location = New System.Drawing.Point(446, 515)
        Me.btnCycle.Name = "btnCycle"
        Me.btnCycle.Selected = False
        Me.btnCycle.ShowFocus = True
        Me.btnCycle.Size = New System.Drawing.Size(45, 47)
        Me.btnCycle.TabIndex = 89
        Me.btnCycle.Toggleable = False
        '
        'pnlError
        '
        Me.pnlError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlError.BackColor = System.Drawing.Color.White
        Me.pnlError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlError.Controls.Add(Me.lblError)
        Me.pnlError.Location = New System.Drawing.Point(22, 69)
        Me.pnlError.Name = "pnlError"
        Me.pnlError.Size = New System.Drawing.Size(887, 440)
        Me.pnlError.TabIndex = 86
        Me.pnlError.Visible = False
        '
        'lblError
        '
        Me.lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(3, 10)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(879, 37)
        Me.lblError.TabIndex = 0
        Me.lblError.Text = "Anonymous List"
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
        Me.btnBack.Location = New System.Drawing.Point(387, 515)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Selected = False
        Me.btnBack.ShowFocus = True
        Me.btnBack.Size = New System.Drawing.Size(45, 47)
        Me.btnBack.TabIndex = 88
        Me.btnBack.Toggleable = False
        '
        'dgvRegistration
        '
        Me.dgvRegistration.AllowUserToAddRows = False
        Me.dgvRegistration.AllowUserToDeleteRows = False
        Me.dgvRegistration.AllowUserToResizeColumns = False
        Me.dgvRegistration.AllowUserToResizeRows = False
        Me.dgvRegistration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvRegistration.BackgroundColor = System.Drawing.Color.White
        Me.dgvRegistration.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegistration.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvRegistration.ColumnHeadersHeight = 30
        Me.dgvRegistration.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvRegistration.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colRegNum, Me.colName, Me.colDevID})
        Me.dgvRegistration.Location = New System.Drawing.Point(22, 69)
        Me.dgvRegistration.MultiSelect = False
        Me.dgvRegistration.Name = "dgvRegistration"
        Me.dgvRegistration.RowHeadersVisible = False
        Me.dgvRegistration.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle23.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle23.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvRegistration.RowsDefaultCellStyle = DataGridViewCellStyle23
        Me.dgvRegistration.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvRegistration.RowTemplate.Height = 40
        Me.dgvRegistration.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRegistration.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRegistration.Size = New System.Drawing.Size(887, 440)
        Me.dgvRegistration.TabIndex = 72
        '
        'colRegNum
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colRegNum.DefaultCellStyle = DataGridViewCellStyle24
        Me.colRegNum.Frozen = True
        Me.colRegNum.HeaderText = ""
        Me.colRegNum.Name = "colRegNum"
        Me.colRegNum.ReadOnly = True
        Me.colRegNum.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colRegNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colName
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colName.DefaultCellStyle = DataGridViewCellStyle22
        Me.colName.Frozen = True
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colName.Width = 415
        '
        'colDevID
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colDevID.DefaultCellStyle = DataGridViewCellStyle25
        Me.colDevID.Frozen = True
        Me.colDevID.HeaderText = "Device ID"
        Me.colDevID.Name = "colDevID"
        Me.colDevID.ReadOnly = True
        Me.colDevID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colDevID.Width = 130
        '
        'lblPartRegister
        '
        Me.lblPartRegister.BackColor = System.Drawing.Color.White
        Me.lblPartRegister.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPartRegister.Location = New System.Drawing.Point(30, 511)
        Me.lblPartRegister.Name = "lblPartRegister"
        Me.lblPartRegister.Size = New System.Drawing.Size(200, 16)
        Me.lblPartRegister.TabIndex = 75
        Me.lblPartRegister.Text = "Participants Registered"
        Me.lblPartRegister.Visible = False
        '
        'btnRegistration
        '
        Me.btnRegistration.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegistration.Image = My.Resources.Resources.reddot
        Me.btnRegistration.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegistration.Location = New System.Drawing.Point(769, 24)
        Me.btnRegistration.Name = "btnRegistration"
        Me.btnRegistration.Padding = New System.Windows.Forms.Padding(4)
        Me.btnRegistration.Size = New System.Drawing.Size(140, 42)
        Me.btnRegistration.TabIndex = 85
        Me.btnRegistration.Text = "Registration Closed"
        Me.btnRegistration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRegistration.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRegistration.UseVisualStyleBackColor = True
        '
        'lblPartCount
        '
        Me.lblPartCount.BackColor = System.Drawing.Color.White
        Me.lblPartCount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPartCount.Location = New System.Drawing.Point(30, 530)
        Me.lblPartCount.Name = "lblPartCount"
        Me.lblPartCount.Size = New System.Drawing.Size(200, 16)
        Me.lblPartCount.TabIndex = 76
        Me.lblPartCount.Text = "(0 / 0)"
        Me.lblPartCount.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Image = My.Resources.Resources.save_session
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(188, 24)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Padding = New System.Windows.Forms.Padding(4)
        Me.btnSave.Size = New System.Drawing.Size(160, 42)
        Me.btnSave.TabIndex = 84
        Me.btnSave.Text = "Save Participant List"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = True
        Me.btnSave.Visible = False
        '
        'btnLoad
        '
        Me.btnLoad.Image = My.Resources.Resources.participants
        Me.btnLoad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLoad.Location = New System.Drawing.Point(22, 24)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Padding = New System.Windows.Forms.Padding(4)
        Me.btnLoad.Size = New System.Drawing.Size(160, 42)
        Me.btnLoad.TabIndex = 83
        Me.btnLoad.Text = "Load Participant List"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLoad.UseVisualStyleBackColor = True
        Me.btnLoad.Visible = False
        '
        'frmRegistration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(937, 581)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(945, 608)
        Me.Name = "frmRegistration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Real-Time Registration Tool"
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.pnlError.ResumeLayout(False)
        CType(Me.dgvRegistration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvRegistration As System.Windows.Forms.DataGridView
    Friend WithEvents lblPartCount As System.Windows.Forms.Label
    Friend WithEvents lblPartRegister As System.Windows.Forms.Label
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRegistration As System.Windows.Forms.Button
    Friend WithEvents tmrPageChange As System.Windows.Forms.Timer
    Friend WithEvents RegisterToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents colRegNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDevID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlError As System.Windows.Forms.Panel
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents btnForward As TurningPoint.TPButton
    Friend WithEvents btnCycle As TurningPoint.TPButton
    Friend WithEvents btnBack As TurningPoint.TPButton
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
End Class
End Namespace
