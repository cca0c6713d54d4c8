Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSampleCharts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSampleCharts))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lnkCantSee = New System.Windows.Forms.LinkLabel
        Me.btnApplySelected = New System.Windows.Forms.Button
        Me.btnApplyAll = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btn2DBar = New System.Windows.Forms.Button
        Me.btn2DDoughnut = New System.Windows.Forms.Button
        Me.btn3DDoughnut = New System.Windows.Forms.Button
        Me.btn2DPie = New System.Windows.Forms.Button
        Me.btn3DPie = New System.Windows.Forms.Button
        Me.btn2DColumn = New System.Windows.Forms.Button
        Me.btn3DColumn = New System.Windows.Forms.Button
        Me.oChartSample = New AxShockwaveFlashObjects.AxShockwaveFlash
        Me.btnClose = New System.Windows.Forms.Button
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.oChartSample, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Controls.Add(Me.lnkCantSee)
        Me.Panel1.Controls.Add(Me.btnApplySelected)
        Me.Panel1.Controls.Add(Me.btnApplyAll)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.oChartSample)
        Me.Panel1.Location = New System.Drawing.Point(16, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(736, 477)
        Me.Panel1.TabIndex = 85
        '
        'lnkCantSee
        '
        Me.lnkCantSee.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkCantSee.Location = New System.Drawing.Point(312, 447)
        Me.lnkCantSee.Name = "lnkCantSee"
        Me.lnkCantSee.Size = New System.Drawing.Size(424, 16)
        Me.lnkCantSee.TabIndex = 11
        Me.lnkCantSee.TabStop = True
        Me.lnkCantSee.Text = "Can't see the charts? Click Here."
        Me.lnkCantSee.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnApplySelected
        '
        Me.btnApplySelected.Location = New System.Drawing.Point(27, 393)
        Me.btnApplySelected.Name = "btnApplySelected"
        Me.btnApplySelected.Size = New System.Drawing.Size(222, 30)
        Me.btnApplySelected.TabIndex = 10
        Me.btnApplySelected.Text = "Apply to Selected Slide(s)"
        Me.btnApplySelected.UseVisualStyleBackColor = True
        '
        'btnApplyAll
        '
        Me.btnApplyAll.Location = New System.Drawing.Point(27, 429)
        Me.btnApplyAll.Name = "btnApplyAll"
        Me.btnApplyAll.Size = New System.Drawing.Size(222, 30)
        Me.btnApplyAll.TabIndex = 9
        Me.btnApplyAll.Text = "Apply to All Slides"
        Me.btnApplyAll.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn2DBar)
        Me.GroupBox1.Controls.Add(Me.btn2DDoughnut)
        Me.GroupBox1.Controls.Add(Me.btn3DDoughnut)
        Me.GroupBox1.Controls.Add(Me.btn2DPie)
        Me.GroupBox1.Controls.Add(Me.btn3DPie)
        Me.GroupBox1.Controls.Add(Me.btn2DColumn)
        Me.GroupBox1.Controls.Add(Me.btn3DColumn)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 345)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'btn2DBar
        '
        Me.btn2DBar.BackgroundImage = CType(resources.GetObject("btn2DBar.BackgroundImage"), System.Drawing.Image)
        Me.btn2DBar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn2DBar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn2DBar.FlatAppearance.BorderSize = 0
        Me.btn2DBar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn2DBar.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2DBar.ForeColor = System.Drawing.Color.White
        Me.btn2DBar.Location = New System.Drawing.Point(6, 303)
        Me.btn2DBar.Name = "btn2DBar"
        Me.btn2DBar.Size = New System.Drawing.Size(244, 29)
        Me.btn2DBar.TabIndex = 7
        Me.btn2DBar.Text = "2D Bar"
        Me.btn2DBar.UseVisualStyleBackColor = True
        '
        'btn2DDoughnut
        '
        Me.btn2DDoughnut.BackgroundImage = CType(resources.GetObject("btn2DDoughnut.BackgroundImage"), System.Drawing.Image)
        Me.btn2DDoughnut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn2DDoughnut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn2DDoughnut.FlatAppearance.BorderSize = 0
        Me.btn2DDoughnut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn2DDoughnut.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2DDoughnut.ForeColor = System.Drawing.Color.White
        Me.btn2DDoughnut.Location = New System.Drawing.Point(6, 257)
        Me.btn2DDoughnut.Name = "btn2DDoughnut"
        Me.btn2DDoughnut.Size = New System.Drawing.Size(244, 29)
        Me.btn2DDoughnut.TabIndex = 6
        Me.btn2DDoughnut.Text = "2D Doughnut"
        Me.btn2DDoughnut.UseVisualStyleBackColor = True
        '
        'btn3DDoughnut
        '
        Me.btn3DDoughnut.BackgroundImage = CType(resources.GetObject("btn3DDoughnut.BackgroundImage"), System.Drawing.Image)
        Me.btn3DDoughnut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn3DDoughnut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn3DDoughnut.FlatAppearance.BorderSize = 0
        Me.btn3DDoughnut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn3DDoughnut.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3DDoughnut.ForeColor = System.Drawing.Color.White
        Me.btn3DDoughnut.Location = New System.Drawing.Point(6, 208)
        Me.btn3DDoughnut.Name = "btn3DDoughnut"
        Me.btn3DDoughnut.Size = New System.Drawing.Size(244, 29)
        Me.btn3DDoughnut.TabIndex = 5
        Me.btn3DDoughnut.Text = "3D Doughnut"
        Me.btn3DDoughnut.UseVisualStyleBackColor = True
        '
        'btn2DPie
        '
        Me.btn2DPie.BackgroundImage = CType(resources.GetObject("btn2DPie.BackgroundImage"), System.Drawing.Image)
        Me.btn2DPie.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn2DPie.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn2DPie.FlatAppearance.BorderSize = 0
        Me.btn2DPie.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn2DPie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2DPie.ForeColor = System.Drawing.Color.White
        Me.btn2DPie.Location = New System.Drawing.Point(6, 157)
        Me.btn2DPie.Name = "btn2DPie"
        Me.btn2DPie.Size = New System.Drawing.Size(244, 29)
        Me.btn2DPie.TabIndex = 4
        Me.btn2DPie.Text = "2D Pie"
        Me.btn2DPie.UseVisualStyleBackColor = True
        '
        'btn3DPie
        '
        Me.btn3DPie.BackgroundImage = CType(resources.GetObject("btn3DPie.BackgroundImage"), System.Drawing.Image)
        Me.btn3DPie.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn3DPie.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn3DPie.FlatAppearance.BorderSize = 0
        Me.btn3DPie.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn3DPie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3DPie.ForeColor = System.Drawing.Color.White
        Me.btn3DPie.Location = New System.Drawing.Point(6, 110)
        Me.btn3DPie.Name = "btn3DPie"
        Me.btn3DPie.Size = New System.Drawing.Size(244, 29)
        Me.btn3DPie.TabIndex = 3
        Me.btn3DPie.Text = "3D Pie"
        Me.btn3DPie.UseVisualStyleBackColor = True
        '
        'btn2DColumn
        '
        Me.btn2DColumn.BackgroundImage = CType(resources.GetObject("btn2DColumn.BackgroundImage"), System.Drawing.Image)
        Me.btn2DColumn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn2DColumn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn2DColumn.FlatAppearance.BorderSize = 0
        Me.btn2DColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn2DColumn.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2DColumn.ForeColor = System.Drawing.Color.White
        Me.btn2DColumn.Location = New System.Drawing.Point(6, 64)
        Me.btn2DColumn.Name = "btn2DColumn"
        Me.btn2DColumn.Size = New System.Drawing.Size(244, 29)
        Me.btn2DColumn.TabIndex = 2
        Me.btn2DColumn.Text = "2D Column"
        Me.btn2DColumn.UseVisualStyleBackColor = True
        '
        'btn3DColumn
        '
        Me.btn3DColumn.BackgroundImage = CType(resources.GetObject("btn3DColumn.BackgroundImage"), System.Drawing.Image)
        Me.btn3DColumn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn3DColumn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn3DColumn.FlatAppearance.BorderSize = 0
        Me.btn3DColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn3DColumn.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3DColumn.ForeColor = System.Drawing.Color.White
        Me.btn3DColumn.Location = New System.Drawing.Point(6, 18)
        Me.btn3DColumn.Name = "btn3DColumn"
        Me.btn3DColumn.Size = New System.Drawing.Size(244, 29)
        Me.btn3DColumn.TabIndex = 1
        Me.btn3DColumn.Text = "3D Column"
        Me.btn3DColumn.UseVisualStyleBackColor = True
        '
        'oChartSample
        '
        Me.oChartSample.Enabled = True
        Me.oChartSample.Location = New System.Drawing.Point(312, 14)
        Me.oChartSample.MaximumSize = New System.Drawing.Size(423, 418)
        Me.oChartSample.Name = "oChartSample"
        Me.oChartSample.OcxState = CType(resources.GetObject("oChartSample.OcxState"), System.Windows.Forms.AxHost.State)
        Me.oChartSample.Size = New System.Drawing.Size(423, 418)
        Me.oChartSample.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(677, 518)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 24)
        Me.btnClose.TabIndex = 86
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(772, 512)
        Me.TpOrangePanel1.TabIndex = 87
        '
        'frmSampleCharts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 548)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(778, 580)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(778, 580)
        Me.Name = "frmSampleCharts"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSampleCharts"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.oChartSample, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents oChartSample As AxShockwaveFlashObjects.AxShockwaveFlash
    Friend WithEvents btn3DColumn As System.Windows.Forms.Button
    Friend WithEvents btn2DPie As System.Windows.Forms.Button
    Friend WithEvents btn3DPie As System.Windows.Forms.Button
    Friend WithEvents btn2DColumn As System.Windows.Forms.Button
    Friend WithEvents btn2DBar As System.Windows.Forms.Button
    Friend WithEvents btn2DDoughnut As System.Windows.Forms.Button
    Friend WithEvents btn3DDoughnut As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnApplyAll As System.Windows.Forms.Button
    Friend WithEvents btnApplySelected As System.Windows.Forms.Button
    Friend WithEvents lnkCantSee As System.Windows.Forms.LinkLabel
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
End Class
End Namespace
