Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFusionCharts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFusionCharts))
        Me.oFusionChart = New AxShockwaveFlashObjects.AxShockwaveFlash
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnToggle = New System.Windows.Forms.Button
        Me.ttToggle = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbFusionCharts = New System.Windows.Forms.ComboBox
        Me.btnBack = New System.Windows.Forms.Button
        CType(Me.oFusionChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'oFusionChart
        '
        Me.oFusionChart.Enabled = True
        Me.oFusionChart.Location = New System.Drawing.Point(0, 32)
        Me.oFusionChart.Name = "oFusionChart"
        Me.oFusionChart.OcxState = CType(resources.GetObject("oFusionChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me.oFusionChart.Size = New System.Drawing.Size(1023, 605)
        Me.oFusionChart.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.BackgroundImage = CType(resources.GetObject("btnClose.BackgroundImage"), System.Drawing.Image)
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnClose.Location = New System.Drawing.Point(1002, 2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(27, 26)
        Me.btnClose.TabIndex = 1
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnToggle
        '
        Me.btnToggle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnToggle.BackColor = System.Drawing.SystemColors.Control
        Me.btnToggle.BackgroundImage = CType(resources.GetObject("btnToggle.BackgroundImage"), System.Drawing.Image)
        Me.btnToggle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnToggle.Location = New System.Drawing.Point(943, 2)
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Size = New System.Drawing.Size(27, 26)
        Me.btnToggle.TabIndex = 2
        Me.btnToggle.UseVisualStyleBackColor = False
        '
        'cmbFusionCharts
        '
        Me.cmbFusionCharts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFusionCharts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFusionCharts.FormattingEnabled = True
        Me.cmbFusionCharts.Location = New System.Drawing.Point(788, 2)
        Me.cmbFusionCharts.Name = "cmbFusionCharts"
        Me.cmbFusionCharts.Size = New System.Drawing.Size(151, 21)
        Me.cmbFusionCharts.TabIndex = 3
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.BackgroundImage = CType(resources.GetObject("btnBack.BackgroundImage"), System.Drawing.Image)
        Me.btnBack.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnBack.Location = New System.Drawing.Point(973, 2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(27, 26)
        Me.btnBack.TabIndex = 4
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'frmFusionCharts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1053, 606)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.cmbFusionCharts)
        Me.Controls.Add(Me.btnToggle)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.oFusionChart)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFusionCharts"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.oFusionChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents oFusionChart As AxShockwaveFlashObjects.AxShockwaveFlash
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnToggle As System.Windows.Forms.Button
    Friend WithEvents ttToggle As System.Windows.Forms.ToolTip
    Friend WithEvents cmbFusionCharts As System.Windows.Forms.ComboBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
End Class
End Namespace
