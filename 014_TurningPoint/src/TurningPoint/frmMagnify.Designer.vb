Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMagnify
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.lstView = New System.Windows.Forms.DataGridView
        Me.DevID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Channels = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Response = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.lstView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstView
        '
        Me.lstView.AllowUserToAddRows = False
        Me.lstView.AllowUserToDeleteRows = False
        Me.lstView.AllowUserToResizeColumns = False
        Me.lstView.AllowUserToResizeRows = False
        Me.lstView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.lstView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DevID, Me.Channels, Me.Response})
        Me.lstView.Location = New System.Drawing.Point(5, 5)
        Me.lstView.MultiSelect = False
        Me.lstView.Name = "lstView"
        Me.lstView.ReadOnly = True
        Me.lstView.RowHeadersVisible = False
        Me.lstView.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.lstView.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.lstView.RowTemplate.Height = 42
        Me.lstView.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.lstView.Size = New System.Drawing.Size(1274, 91)
        Me.lstView.TabIndex = 0
        Me.lstView.TabStop = False
        '
        'DevID
        '
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        Me.DevID.DefaultCellStyle = DataGridViewCellStyle1
        Me.DevID.HeaderText = "Device ID"
        Me.DevID.Name = "DevID"
        Me.DevID.ReadOnly = True
        Me.DevID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Channels
        '
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White
        Me.Channels.DefaultCellStyle = DataGridViewCellStyle2
        Me.Channels.HeaderText = "Channel"
        Me.Channels.Name = "Channels"
        Me.Channels.ReadOnly = True
        Me.Channels.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Response
        '
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White
        Me.Response.DefaultCellStyle = DataGridViewCellStyle3
        Me.Response.HeaderText = "Response"
        Me.Response.Name = "Response"
        Me.Response.ReadOnly = True
        Me.Response.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmMagnify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 39.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(103, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1284, 101)
        Me.ControlBox = False
        Me.Controls.Add(Me.lstView)
        Me.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(9)
        Me.Name = "frmMagnify"
        Me.ShowInTaskbar = False
        CType(Me.lstView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstView As System.Windows.Forms.DataGridView
    Friend WithEvents DevID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Channels As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Response As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
