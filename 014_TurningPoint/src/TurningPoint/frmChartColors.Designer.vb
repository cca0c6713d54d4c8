Namespace TurningPoint
Partial Class frmChartColors
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnUndo As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblColor10 As System.Windows.Forms.Label
    Friend WithEvents lblAns1 As System.Windows.Forms.Label
    Friend WithEvents lblColor2 As System.Windows.Forms.Label
    Friend WithEvents lblColor9 As System.Windows.Forms.Label
    Friend WithEvents lblColor4 As System.Windows.Forms.Label
    Friend WithEvents lblColor5 As System.Windows.Forms.Label
    Friend WithEvents lblAns3 As System.Windows.Forms.Label
    Friend WithEvents lblAns6 As System.Windows.Forms.Label
    Friend WithEvents lblAns7 As System.Windows.Forms.Label
    Friend WithEvents lblAns8 As System.Windows.Forms.Label
    Friend WithEvents lblAns9 As System.Windows.Forms.Label
    Friend WithEvents lblAns10 As System.Windows.Forms.Label
    Friend WithEvents lblColor8 As System.Windows.Forms.Label
    Friend WithEvents lblColor1 As System.Windows.Forms.Label
    Friend WithEvents lblAns4 As System.Windows.Forms.Label
    Friend WithEvents lblColor7 As System.Windows.Forms.Label
    Friend WithEvents lblAns2 As System.Windows.Forms.Label
    Friend WithEvents lblColor3 As System.Windows.Forms.Label
    Friend WithEvents lblColor6 As System.Windows.Forms.Label
    Friend WithEvents lblAns5 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblCorrtxt As System.Windows.Forms.Label
    Friend WithEvents lblInCortxt As System.Windows.Forms.Label
    Friend WithEvents lblColorIncor As System.Windows.Forms.Label
    Friend WithEvents lblColorCor As System.Windows.Forms.Label
    Friend WithEvents lblHighlight1 As System.Windows.Forms.Label
    Friend WithEvents lblHighlight2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnDone = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.btnUndo = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblColor10 = New System.Windows.Forms.Label
        Me.lblColor2 = New System.Windows.Forms.Label
        Me.lblColor9 = New System.Windows.Forms.Label
        Me.lblColor4 = New System.Windows.Forms.Label
        Me.lblColor5 = New System.Windows.Forms.Label
        Me.lblColor8 = New System.Windows.Forms.Label
        Me.lblColor1 = New System.Windows.Forms.Label
        Me.lblColor7 = New System.Windows.Forms.Label
        Me.lblColor3 = New System.Windows.Forms.Label
        Me.lblColor6 = New System.Windows.Forms.Label
        Me.lblHighlight1 = New System.Windows.Forms.Label
        Me.lblAns1 = New System.Windows.Forms.Label
        Me.lblAns3 = New System.Windows.Forms.Label
        Me.lblAns6 = New System.Windows.Forms.Label
        Me.lblAns7 = New System.Windows.Forms.Label
        Me.lblAns8 = New System.Windows.Forms.Label
        Me.lblAns9 = New System.Windows.Forms.Label
        Me.lblAns10 = New System.Windows.Forms.Label
        Me.lblAns4 = New System.Windows.Forms.Label
        Me.lblAns2 = New System.Windows.Forms.Label
        Me.lblAns5 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblColorIncor = New System.Windows.Forms.Label
        Me.lblColorCor = New System.Windows.Forms.Label
        Me.lblHighlight2 = New System.Windows.Forms.Label
        Me.lblInCortxt = New System.Windows.Forms.Label
        Me.lblCorrtxt = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDone.Location = New System.Drawing.Point(212, 187)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 74
        Me.btnDone.Text = "Done"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(7, 187)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(74, 24)
        Me.Button2.TabIndex = 75
        Me.Button2.Text = "Defaults"
        '
        'btnUndo
        '
        Me.btnUndo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUndo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUndo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUndo.Location = New System.Drawing.Point(111, 187)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(74, 24)
        Me.btnUndo.TabIndex = 76
        Me.btnUndo.Text = "Undo"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(-1, -1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(302, 182)
        Me.Panel1.TabIndex = 77
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblColor10)
        Me.Panel3.Controls.Add(Me.lblColor2)
        Me.Panel3.Controls.Add(Me.lblColor9)
        Me.Panel3.Controls.Add(Me.lblColor4)
        Me.Panel3.Controls.Add(Me.lblColor5)
        Me.Panel3.Controls.Add(Me.lblColor8)
        Me.Panel3.Controls.Add(Me.lblColor1)
        Me.Panel3.Controls.Add(Me.lblColor7)
        Me.Panel3.Controls.Add(Me.lblColor3)
        Me.Panel3.Controls.Add(Me.lblColor6)
        Me.Panel3.Controls.Add(Me.lblHighlight1)
        Me.Panel3.Controls.Add(Me.lblAns1)
        Me.Panel3.Controls.Add(Me.lblAns3)
        Me.Panel3.Controls.Add(Me.lblAns6)
        Me.Panel3.Controls.Add(Me.lblAns7)
        Me.Panel3.Controls.Add(Me.lblAns8)
        Me.Panel3.Controls.Add(Me.lblAns9)
        Me.Panel3.Controls.Add(Me.lblAns10)
        Me.Panel3.Controls.Add(Me.lblAns4)
        Me.Panel3.Controls.Add(Me.lblAns2)
        Me.Panel3.Controls.Add(Me.lblAns5)
        Me.Panel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(7, 7)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(282, 106)
        Me.Panel3.TabIndex = 74
        '
        'lblColor10
        '
        Me.lblColor10.BackColor = System.Drawing.Color.White
        Me.lblColor10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor10.Location = New System.Drawing.Point(227, 75)
        Me.lblColor10.Name = "lblColor10"
        Me.lblColor10.Size = New System.Drawing.Size(32, 16)
        Me.lblColor10.TabIndex = 76
        '
        'lblColor2
        '
        Me.lblColor2.BackColor = System.Drawing.Color.White
        Me.lblColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor2.Location = New System.Drawing.Point(74, 28)
        Me.lblColor2.Name = "lblColor2"
        Me.lblColor2.Size = New System.Drawing.Size(32, 16)
        Me.lblColor2.TabIndex = 68
        '
        'lblColor9
        '
        Me.lblColor9.BackColor = System.Drawing.Color.White
        Me.lblColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor9.Location = New System.Drawing.Point(175, 75)
        Me.lblColor9.Name = "lblColor9"
        Me.lblColor9.Size = New System.Drawing.Size(32, 16)
        Me.lblColor9.TabIndex = 75
        '
        'lblColor4
        '
        Me.lblColor4.BackColor = System.Drawing.Color.White
        Me.lblColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor4.Location = New System.Drawing.Point(175, 28)
        Me.lblColor4.Name = "lblColor4"
        Me.lblColor4.Size = New System.Drawing.Size(32, 16)
        Me.lblColor4.TabIndex = 70
        '
        'lblColor5
        '
        Me.lblColor5.BackColor = System.Drawing.Color.White
        Me.lblColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor5.Location = New System.Drawing.Point(227, 28)
        Me.lblColor5.Name = "lblColor5"
        Me.lblColor5.Size = New System.Drawing.Size(32, 16)
        Me.lblColor5.TabIndex = 71
        '
        'lblColor8
        '
        Me.lblColor8.BackColor = System.Drawing.Color.White
        Me.lblColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor8.Location = New System.Drawing.Point(124, 75)
        Me.lblColor8.Name = "lblColor8"
        Me.lblColor8.Size = New System.Drawing.Size(32, 16)
        Me.lblColor8.TabIndex = 74
        '
        'lblColor1
        '
        Me.lblColor1.BackColor = System.Drawing.Color.White
        Me.lblColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor1.Location = New System.Drawing.Point(22, 28)
        Me.lblColor1.Name = "lblColor1"
        Me.lblColor1.Size = New System.Drawing.Size(32, 16)
        Me.lblColor1.TabIndex = 67
        Me.lblColor1.Tag = ""
        '
        'lblColor7
        '
        Me.lblColor7.BackColor = System.Drawing.Color.White
        Me.lblColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor7.Location = New System.Drawing.Point(74, 75)
        Me.lblColor7.Name = "lblColor7"
        Me.lblColor7.Size = New System.Drawing.Size(32, 16)
        Me.lblColor7.TabIndex = 73
        '
        'lblColor3
        '
        Me.lblColor3.BackColor = System.Drawing.Color.White
        Me.lblColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor3.Location = New System.Drawing.Point(124, 28)
        Me.lblColor3.Name = "lblColor3"
        Me.lblColor3.Size = New System.Drawing.Size(32, 16)
        Me.lblColor3.TabIndex = 69
        '
        'lblColor6
        '
        Me.lblColor6.BackColor = System.Drawing.Color.White
        Me.lblColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColor6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColor6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColor6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor6.Location = New System.Drawing.Point(22, 75)
        Me.lblColor6.Name = "lblColor6"
        Me.lblColor6.Size = New System.Drawing.Size(32, 16)
        Me.lblColor6.TabIndex = 72
        '
        'lblHighlight1
        '
        Me.lblHighlight1.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblHighlight1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighlight1.Location = New System.Drawing.Point(19, 26)
        Me.lblHighlight1.Name = "lblHighlight1"
        Me.lblHighlight1.Size = New System.Drawing.Size(37, 20)
        Me.lblHighlight1.TabIndex = 87
        Me.lblHighlight1.Visible = False
        '
        'lblAns1
        '
        Me.lblAns1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns1.Location = New System.Drawing.Point(22, 1)
        Me.lblAns1.Name = "lblAns1"
        Me.lblAns1.Size = New System.Drawing.Size(35, 22)
        Me.lblAns1.TabIndex = 77
        Me.lblAns1.Text = "1"
        Me.lblAns1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns3
        '
        Me.lblAns3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns3.Location = New System.Drawing.Point(124, 1)
        Me.lblAns3.Name = "lblAns3"
        Me.lblAns3.Size = New System.Drawing.Size(35, 22)
        Me.lblAns3.TabIndex = 79
        Me.lblAns3.Text = "3"
        Me.lblAns3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns6
        '
        Me.lblAns6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns6.Location = New System.Drawing.Point(22, 50)
        Me.lblAns6.Name = "lblAns6"
        Me.lblAns6.Size = New System.Drawing.Size(35, 22)
        Me.lblAns6.TabIndex = 82
        Me.lblAns6.Text = "6"
        Me.lblAns6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns7
        '
        Me.lblAns7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns7.Location = New System.Drawing.Point(74, 50)
        Me.lblAns7.Name = "lblAns7"
        Me.lblAns7.Size = New System.Drawing.Size(35, 22)
        Me.lblAns7.TabIndex = 83
        Me.lblAns7.Text = "7"
        Me.lblAns7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns8
        '
        Me.lblAns8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns8.Location = New System.Drawing.Point(124, 50)
        Me.lblAns8.Name = "lblAns8"
        Me.lblAns8.Size = New System.Drawing.Size(35, 22)
        Me.lblAns8.TabIndex = 84
        Me.lblAns8.Text = "8"
        Me.lblAns8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns9
        '
        Me.lblAns9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns9.Location = New System.Drawing.Point(173, 50)
        Me.lblAns9.Name = "lblAns9"
        Me.lblAns9.Size = New System.Drawing.Size(35, 22)
        Me.lblAns9.TabIndex = 85
        Me.lblAns9.Text = "9"
        Me.lblAns9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns10
        '
        Me.lblAns10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns10.Location = New System.Drawing.Point(226, 50)
        Me.lblAns10.Name = "lblAns10"
        Me.lblAns10.Size = New System.Drawing.Size(35, 22)
        Me.lblAns10.TabIndex = 86
        Me.lblAns10.Text = "10"
        Me.lblAns10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns4
        '
        Me.lblAns4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns4.Location = New System.Drawing.Point(173, 1)
        Me.lblAns4.Name = "lblAns4"
        Me.lblAns4.Size = New System.Drawing.Size(35, 22)
        Me.lblAns4.TabIndex = 80
        Me.lblAns4.Text = "4"
        Me.lblAns4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns2
        '
        Me.lblAns2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns2.Location = New System.Drawing.Point(74, 1)
        Me.lblAns2.Name = "lblAns2"
        Me.lblAns2.Size = New System.Drawing.Size(35, 22)
        Me.lblAns2.TabIndex = 78
        Me.lblAns2.Text = "2"
        Me.lblAns2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAns5
        '
        Me.lblAns5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAns5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAns5.Location = New System.Drawing.Point(226, 1)
        Me.lblAns5.Name = "lblAns5"
        Me.lblAns5.Size = New System.Drawing.Size(35, 22)
        Me.lblAns5.TabIndex = 81
        Me.lblAns5.Text = "5"
        Me.lblAns5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lblColorIncor)
        Me.Panel4.Controls.Add(Me.lblColorCor)
        Me.Panel4.Controls.Add(Me.lblHighlight2)
        Me.Panel4.Controls.Add(Me.lblInCortxt)
        Me.Panel4.Controls.Add(Me.lblCorrtxt)
        Me.Panel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel4.Location = New System.Drawing.Point(7, 119)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(282, 56)
        Me.Panel4.TabIndex = 75
        '
        'lblColorIncor
        '
        Me.lblColorIncor.BackColor = System.Drawing.Color.White
        Me.lblColorIncor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColorIncor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColorIncor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColorIncor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColorIncor.Location = New System.Drawing.Point(164, 31)
        Me.lblColorIncor.Name = "lblColorIncor"
        Me.lblColorIncor.Size = New System.Drawing.Size(32, 16)
        Me.lblColorIncor.TabIndex = 74
        '
        'lblColorCor
        '
        Me.lblColorCor.BackColor = System.Drawing.Color.White
        Me.lblColorCor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColorCor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblColorCor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblColorCor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColorCor.Location = New System.Drawing.Point(84, 31)
        Me.lblColorCor.Name = "lblColorCor"
        Me.lblColorCor.Size = New System.Drawing.Size(32, 16)
        Me.lblColorCor.TabIndex = 73
        '
        'lblHighlight2
        '
        Me.lblHighlight2.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblHighlight2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighlight2.Location = New System.Drawing.Point(82, 29)
        Me.lblHighlight2.Name = "lblHighlight2"
        Me.lblHighlight2.Size = New System.Drawing.Size(36, 20)
        Me.lblHighlight2.TabIndex = 77
        Me.lblHighlight2.Visible = False
        '
        'lblInCortxt
        '
        Me.lblInCortxt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInCortxt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInCortxt.Location = New System.Drawing.Point(159, 5)
        Me.lblInCortxt.Name = "lblInCortxt"
        Me.lblInCortxt.Size = New System.Drawing.Size(70, 23)
        Me.lblInCortxt.TabIndex = 76
        Me.lblInCortxt.Text = "Incorrect"
        '
        'lblCorrtxt
        '
        Me.lblCorrtxt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCorrtxt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCorrtxt.Location = New System.Drawing.Point(82, 5)
        Me.lblCorrtxt.Name = "lblCorrtxt"
        Me.lblCorrtxt.Size = New System.Drawing.Size(70, 23)
        Me.lblCorrtxt.TabIndex = 75
        Me.lblCorrtxt.Text = "Correct"
        '
        'frmChartColors
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(294, 215)
        Me.Controls.Add(Me.btnUndo)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmChartColors"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Chart Colors"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
