Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPresenter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPresenter))
        Me.pnlBack = New System.Windows.Forms.Panel
        Me.txtGen10 = New System.Windows.Forms.TextBox
        Me.txtYesNo = New System.Windows.Forms.TextBox
        Me.txtRepoll = New System.Windows.Forms.TextBox
        Me.txtNext = New System.Windows.Forms.TextBox
        Me.txtPrev = New System.Windows.Forms.TextBox
        Me.txtStart = New System.Windows.Forms.TextBox
        Me.PictureBox12 = New System.Windows.Forms.PictureBox
        Me.cboBQ = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtDeviceID = New System.Windows.Forms.TextBox
        Me.lblSlides = New System.Windows.Forms.Label
        Me.btnClearAll = New System.Windows.Forms.Button
        Me.cboB0 = New System.Windows.Forms.ComboBox
        Me.cboB9 = New System.Windows.Forms.ComboBox
        Me.cboB8 = New System.Windows.Forms.ComboBox
        Me.cboB7 = New System.Windows.Forms.ComboBox
        Me.PictureBox11 = New System.Windows.Forms.PictureBox
        Me.PictureBox9 = New System.Windows.Forms.PictureBox
        Me.PictureBox8 = New System.Windows.Forms.PictureBox
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnDone = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.pnlBack.SuspendLayout()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBack
        '
        Me.pnlBack.BackColor = System.Drawing.Color.White
        Me.pnlBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBack.Controls.Add(Me.txtGen10)
        Me.pnlBack.Controls.Add(Me.txtYesNo)
        Me.pnlBack.Controls.Add(Me.txtRepoll)
        Me.pnlBack.Controls.Add(Me.txtNext)
        Me.pnlBack.Controls.Add(Me.txtPrev)
        Me.pnlBack.Controls.Add(Me.txtStart)
        Me.pnlBack.Controls.Add(Me.PictureBox12)
        Me.pnlBack.Controls.Add(Me.cboBQ)
        Me.pnlBack.Controls.Add(Me.Panel1)
        Me.pnlBack.Controls.Add(Me.cboB0)
        Me.pnlBack.Controls.Add(Me.cboB9)
        Me.pnlBack.Controls.Add(Me.cboB8)
        Me.pnlBack.Controls.Add(Me.cboB7)
        Me.pnlBack.Controls.Add(Me.PictureBox11)
        Me.pnlBack.Controls.Add(Me.PictureBox9)
        Me.pnlBack.Controls.Add(Me.PictureBox8)
        Me.pnlBack.Controls.Add(Me.PictureBox7)
        Me.pnlBack.Controls.Add(Me.PictureBox6)
        Me.pnlBack.Controls.Add(Me.PictureBox5)
        Me.pnlBack.Controls.Add(Me.PictureBox4)
        Me.pnlBack.Controls.Add(Me.PictureBox3)
        Me.pnlBack.Controls.Add(Me.PictureBox2)
        Me.pnlBack.Controls.Add(Me.PictureBox1)
        Me.pnlBack.Controls.Add(Me.lblSelect)
        Me.pnlBack.Location = New System.Drawing.Point(16, 12)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(525, 373)
        Me.pnlBack.TabIndex = 0
        '
        'txtGen10
        '
        Me.txtGen10.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtGen10.Location = New System.Drawing.Point(48, 315)
        Me.txtGen10.Name = "txtGen10"
        Me.txtGen10.ReadOnly = True
        Me.txtGen10.Size = New System.Drawing.Size(203, 21)
        Me.txtGen10.TabIndex = 41
        '
        'txtYesNo
        '
        Me.txtYesNo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtYesNo.Location = New System.Drawing.Point(48, 277)
        Me.txtYesNo.Name = "txtYesNo"
        Me.txtYesNo.ReadOnly = True
        Me.txtYesNo.Size = New System.Drawing.Size(203, 21)
        Me.txtYesNo.TabIndex = 39
        '
        'txtRepoll
        '
        Me.txtRepoll.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtRepoll.Location = New System.Drawing.Point(48, 239)
        Me.txtRepoll.Name = "txtRepoll"
        Me.txtRepoll.ReadOnly = True
        Me.txtRepoll.Size = New System.Drawing.Size(203, 21)
        Me.txtRepoll.TabIndex = 38
        '
        'txtNext
        '
        Me.txtNext.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtNext.Location = New System.Drawing.Point(48, 201)
        Me.txtNext.Name = "txtNext"
        Me.txtNext.ReadOnly = True
        Me.txtNext.Size = New System.Drawing.Size(203, 21)
        Me.txtNext.TabIndex = 37
        '
        'txtPrev
        '
        Me.txtPrev.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtPrev.Location = New System.Drawing.Point(48, 163)
        Me.txtPrev.Name = "txtPrev"
        Me.txtPrev.ReadOnly = True
        Me.txtPrev.Size = New System.Drawing.Size(203, 21)
        Me.txtPrev.TabIndex = 36
        '
        'txtStart
        '
        Me.txtStart.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtStart.Location = New System.Drawing.Point(48, 125)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.ReadOnly = True
        Me.txtStart.Size = New System.Drawing.Size(203, 21)
        Me.txtStart.TabIndex = 35
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = CType(resources.GetObject("PictureBox12.Image"), System.Drawing.Image)
        Me.PictureBox12.Location = New System.Drawing.Point(10, 307)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox12.TabIndex = 29
        Me.PictureBox12.TabStop = False
        '
        'cboBQ
        '
        Me.cboBQ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBQ.FormattingEnabled = True
        Me.cboBQ.Location = New System.Drawing.Point(309, 277)
        Me.cboBQ.Name = "cboBQ"
        Me.cboBQ.Size = New System.Drawing.Size(203, 21)
        Me.cboBQ.Sorted = True
        Me.cboBQ.TabIndex = 26
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.txtDeviceID)
        Me.Panel1.Controls.Add(Me.lblSlides)
        Me.Panel1.Controls.Add(Me.btnClearAll)
        Me.Panel1.Location = New System.Drawing.Point(10, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(502, 79)
        Me.Panel1.TabIndex = 21
        '
        'txtDeviceID
        '
        Me.txtDeviceID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtDeviceID.Location = New System.Drawing.Point(132, 27)
        Me.txtDeviceID.Name = "txtDeviceID"
        Me.txtDeviceID.Size = New System.Drawing.Size(236, 21)
        Me.txtDeviceID.TabIndex = 12
        '
        'lblSlides
        '
        Me.lblSlides.Location = New System.Drawing.Point(30, -2)
        Me.lblSlides.Name = "lblSlides"
        Me.lblSlides.Size = New System.Drawing.Size(433, 26)
        Me.lblSlides.TabIndex = 11
        Me.lblSlides.Text = "Enter the Device ID of the Response Device that you wish to use as the Presenter:"
        Me.lblSlides.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClearAll.Location = New System.Drawing.Point(420, 48)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(74, 24)
        Me.btnClearAll.TabIndex = 10
        Me.btnClearAll.Text = "Clear All"
        '
        'cboB0
        '
        Me.cboB0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB0.FormattingEnabled = True
        Me.cboB0.Location = New System.Drawing.Point(309, 239)
        Me.cboB0.Name = "cboB0"
        Me.cboB0.Size = New System.Drawing.Size(203, 21)
        Me.cboB0.Sorted = True
        Me.cboB0.TabIndex = 20
        '
        'cboB9
        '
        Me.cboB9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB9.FormattingEnabled = True
        Me.cboB9.Location = New System.Drawing.Point(309, 201)
        Me.cboB9.Name = "cboB9"
        Me.cboB9.Size = New System.Drawing.Size(203, 21)
        Me.cboB9.Sorted = True
        Me.cboB9.TabIndex = 19
        '
        'cboB8
        '
        Me.cboB8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB8.FormattingEnabled = True
        Me.cboB8.Location = New System.Drawing.Point(308, 163)
        Me.cboB8.Name = "cboB8"
        Me.cboB8.Size = New System.Drawing.Size(203, 21)
        Me.cboB8.Sorted = True
        Me.cboB8.TabIndex = 18
        '
        'cboB7
        '
        Me.cboB7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB7.FormattingEnabled = True
        Me.cboB7.Location = New System.Drawing.Point(309, 125)
        Me.cboB7.Name = "cboB7"
        Me.cboB7.Size = New System.Drawing.Size(203, 21)
        Me.cboB7.Sorted = True
        Me.cboB7.TabIndex = 17
        '
        'PictureBox11
        '
        Me.PictureBox11.Image = CType(resources.GetObject("PictureBox11.Image"), System.Drawing.Image)
        Me.PictureBox11.Location = New System.Drawing.Point(271, 269)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox11.TabIndex = 10
        Me.PictureBox11.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(10, 117)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox9.TabIndex = 8
        Me.PictureBox9.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(271, 231)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox8.TabIndex = 7
        Me.PictureBox8.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(271, 193)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox7.TabIndex = 6
        Me.PictureBox7.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(271, 155)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox6.TabIndex = 5
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(271, 117)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox5.TabIndex = 4
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(10, 269)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox4.TabIndex = 3
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(10, 231)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(10, 193)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(10, 155)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblSelect
        '
        Me.lblSelect.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelect.Location = New System.Drawing.Point(97, 92)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(306, 22)
        Me.lblSelect.TabIndex = 22
        Me.lblSelect.Text = "Assign button functions below..."
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "1.bmp")
        Me.ImageList1.Images.SetKeyName(1, "2.bmp")
        Me.ImageList1.Images.SetKeyName(2, "3.bmp")
        Me.ImageList1.Images.SetKeyName(3, "4.bmp")
        Me.ImageList1.Images.SetKeyName(4, "5.bmp")
        Me.ImageList1.Images.SetKeyName(5, "6.bmp")
        Me.ImageList1.Images.SetKeyName(6, "7.bmp")
        Me.ImageList1.Images.SetKeyName(7, "8.bmp")
        Me.ImageList1.Images.SetKeyName(8, "9.bmp")
        Me.ImageList1.Images.SetKeyName(9, "0.bmp")
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Location = New System.Drawing.Point(470, 7)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 11
        Me.btnDone.Text = "Done"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(389, 7)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnDone)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 398)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(558, 42)
        Me.Panel2.TabIndex = 13
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(558, 400)
        Me.TpOrangePanel1.TabIndex = 14
        '
        'frmPresenter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(558, 440)
        Me.Controls.Add(Me.pnlBack)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPresenter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TurningPoint - Response Device Presenter Setup"
        Me.pnlBack.ResumeLayout(False)
        Me.pnlBack.PerformLayout()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBack As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents cboB0 As System.Windows.Forms.ComboBox
    Friend WithEvents cboB9 As System.Windows.Forms.ComboBox
    Friend WithEvents cboB8 As System.Windows.Forms.ComboBox
    Friend WithEvents cboB7 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents txtDeviceID As System.Windows.Forms.TextBox
    Friend WithEvents lblSlides As System.Windows.Forms.Label
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboBQ As System.Windows.Forms.ComboBox
    Friend WithEvents txtGen10 As System.Windows.Forms.TextBox
    Friend WithEvents txtYesNo As System.Windows.Forms.TextBox
    Friend WithEvents txtRepoll As System.Windows.Forms.TextBox
    Friend WithEvents txtNext As System.Windows.Forms.TextBox
    Friend WithEvents txtPrev As System.Windows.Forms.TextBox
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
End Class
End Namespace
