<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContextTaskPane
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Ans1ValLabel = New System.Windows.Forms.Label()
        Me.cboAns1Vals = New System.Windows.Forms.ComboBox()
        Me.Ans1 = New System.Windows.Forms.GroupBox()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.Ans2 = New System.Windows.Forms.GroupBox()
        Me.cboAns2Vals = New System.Windows.Forms.ComboBox()
        Me.Ans2ValLabel = New System.Windows.Forms.Label()
        Me.Ans3 = New System.Windows.Forms.GroupBox()
        Me.cboAns3Vals = New System.Windows.Forms.ComboBox()
        Me.Ans3ValLabel = New System.Windows.Forms.Label()
        Me.Ans4 = New System.Windows.Forms.GroupBox()
        Me.cboAns4Vals = New System.Windows.Forms.ComboBox()
        Me.Ans4ValLabel = New System.Windows.Forms.Label()
        Me.Ans5 = New System.Windows.Forms.GroupBox()
        Me.cboAns5Vals = New System.Windows.Forms.ComboBox()
        Me.Ans5ValLabel = New System.Windows.Forms.Label()
        Me.Ans6 = New System.Windows.Forms.GroupBox()
        Me.cboAns6Vals = New System.Windows.Forms.ComboBox()
        Me.Ans6ValLabel = New System.Windows.Forms.Label()
        Me.Ans7 = New System.Windows.Forms.GroupBox()
        Me.cboAns7Vals = New System.Windows.Forms.ComboBox()
        Me.Ans7ValLabel = New System.Windows.Forms.Label()
        Me.Ans8 = New System.Windows.Forms.GroupBox()
        Me.cboAns8Vals = New System.Windows.Forms.ComboBox()
        Me.Ans8ValLabel = New System.Windows.Forms.Label()
        Me.Ans9 = New System.Windows.Forms.GroupBox()
        Me.cboAns9Vals = New System.Windows.Forms.ComboBox()
        Me.Ans9ValLabel = New System.Windows.Forms.Label()
        Me.Ans10 = New System.Windows.Forms.GroupBox()
        Me.cboAns10Vals = New System.Windows.Forms.ComboBox()
        Me.Ans10ValLabel = New System.Windows.Forms.Label()
        Me.Ans1.SuspendLayout()
        Me.Ans2.SuspendLayout()
        Me.Ans3.SuspendLayout()
        Me.Ans4.SuspendLayout()
        Me.Ans5.SuspendLayout()
        Me.Ans6.SuspendLayout()
        Me.Ans7.SuspendLayout()
        Me.Ans8.SuspendLayout()
        Me.Ans9.SuspendLayout()
        Me.Ans10.SuspendLayout()
        Me.SuspendLayout()
        '
        'Ans1ValLabel
        '
        Me.Ans1ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans1ValLabel.AutoSize = True
        Me.Ans1ValLabel.Location = New System.Drawing.Point(72, 11)
        Me.Ans1ValLabel.Name = "Ans1ValLabel"
        Me.Ans1ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans1ValLabel.TabIndex = 1
        Me.Ans1ValLabel.Text = "Answer Value:"
        '
        'cboAns1Vals
        '
        Me.cboAns1Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns1Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns1Vals.FormattingEnabled = True
        Me.cboAns1Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns1Vals.Location = New System.Drawing.Point(52, 27)
        Me.cboAns1Vals.Name = "cboAns1Vals"
        Me.cboAns1Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns1Vals.TabIndex = 2
        '
        'Ans1
        '
        Me.Ans1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans1.Controls.Add(Me.cboAns1Vals)
        Me.Ans1.Controls.Add(Me.Ans1ValLabel)
        Me.Ans1.Location = New System.Drawing.Point(7, 44)
        Me.Ans1.Name = "Ans1"
        Me.Ans1.Size = New System.Drawing.Size(221, 56)
        Me.Ans1.TabIndex = 18
        Me.Ans1.TabStop = False
        Me.Ans1.Text = "Answer 10: 1234567890123456789012345"
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.Location = New System.Drawing.Point(10, 3)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(215, 35)
        Me.btnClearAll.TabIndex = 19
        Me.btnClearAll.Text = "Clear All Answer Values"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'Ans2
        '
        Me.Ans2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans2.Controls.Add(Me.cboAns2Vals)
        Me.Ans2.Controls.Add(Me.Ans2ValLabel)
        Me.Ans2.Location = New System.Drawing.Point(7, 99)
        Me.Ans2.Name = "Ans2"
        Me.Ans2.Size = New System.Drawing.Size(221, 56)
        Me.Ans2.TabIndex = 20
        Me.Ans2.TabStop = False
        Me.Ans2.Text = "GroupBox2"
        '
        'cboAns2Vals
        '
        Me.cboAns2Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns2Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns2Vals.FormattingEnabled = True
        Me.cboAns2Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns2Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns2Vals.Name = "cboAns2Vals"
        Me.cboAns2Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns2Vals.TabIndex = 2
        '
        'Ans2ValLabel
        '
        Me.Ans2ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans2ValLabel.AutoSize = True
        Me.Ans2ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans2ValLabel.Name = "Ans2ValLabel"
        Me.Ans2ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans2ValLabel.TabIndex = 1
        Me.Ans2ValLabel.Text = "Answer Value:"
        '
        'Ans3
        '
        Me.Ans3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans3.Controls.Add(Me.cboAns3Vals)
        Me.Ans3.Controls.Add(Me.Ans3ValLabel)
        Me.Ans3.Location = New System.Drawing.Point(7, 155)
        Me.Ans3.Name = "Ans3"
        Me.Ans3.Size = New System.Drawing.Size(221, 56)
        Me.Ans3.TabIndex = 21
        Me.Ans3.TabStop = False
        Me.Ans3.Text = "GroupBox3"
        '
        'cboAns3Vals
        '
        Me.cboAns3Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns3Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns3Vals.FormattingEnabled = True
        Me.cboAns3Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns3Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns3Vals.Name = "cboAns3Vals"
        Me.cboAns3Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns3Vals.TabIndex = 2
        '
        'Ans3ValLabel
        '
        Me.Ans3ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans3ValLabel.AutoSize = True
        Me.Ans3ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans3ValLabel.Name = "Ans3ValLabel"
        Me.Ans3ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans3ValLabel.TabIndex = 1
        Me.Ans3ValLabel.Text = "Answer Value:"
        '
        'Ans4
        '
        Me.Ans4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans4.Controls.Add(Me.cboAns4Vals)
        Me.Ans4.Controls.Add(Me.Ans4ValLabel)
        Me.Ans4.Location = New System.Drawing.Point(7, 210)
        Me.Ans4.Name = "Ans4"
        Me.Ans4.Size = New System.Drawing.Size(221, 56)
        Me.Ans4.TabIndex = 22
        Me.Ans4.TabStop = False
        Me.Ans4.Text = "GroupBox4"
        '
        'cboAns4Vals
        '
        Me.cboAns4Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns4Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns4Vals.FormattingEnabled = True
        Me.cboAns4Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns4Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns4Vals.Name = "cboAns4Vals"
        Me.cboAns4Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns4Vals.TabIndex = 2
        '
        'Ans4ValLabel
        '
        Me.Ans4ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans4ValLabel.AutoSize = True
        Me.Ans4ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans4ValLabel.Name = "Ans4ValLabel"
        Me.Ans4ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans4ValLabel.TabIndex = 1
        Me.Ans4ValLabel.Text = "Answer Value:"
        '
        'Ans5
        '
        Me.Ans5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans5.Controls.Add(Me.cboAns5Vals)
        Me.Ans5.Controls.Add(Me.Ans5ValLabel)
        Me.Ans5.Location = New System.Drawing.Point(7, 265)
        Me.Ans5.Name = "Ans5"
        Me.Ans5.Size = New System.Drawing.Size(221, 56)
        Me.Ans5.TabIndex = 23
        Me.Ans5.TabStop = False
        Me.Ans5.Text = "GroupBox5"
        '
        'cboAns5Vals
        '
        Me.cboAns5Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns5Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns5Vals.FormattingEnabled = True
        Me.cboAns5Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns5Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns5Vals.Name = "cboAns5Vals"
        Me.cboAns5Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns5Vals.TabIndex = 2
        '
        'Ans5ValLabel
        '
        Me.Ans5ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans5ValLabel.AutoSize = True
        Me.Ans5ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans5ValLabel.Name = "Ans5ValLabel"
        Me.Ans5ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans5ValLabel.TabIndex = 1
        Me.Ans5ValLabel.Text = "Answer Value:"
        '
        'Ans6
        '
        Me.Ans6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans6.Controls.Add(Me.cboAns6Vals)
        Me.Ans6.Controls.Add(Me.Ans6ValLabel)
        Me.Ans6.Location = New System.Drawing.Point(7, 320)
        Me.Ans6.Name = "Ans6"
        Me.Ans6.Size = New System.Drawing.Size(221, 56)
        Me.Ans6.TabIndex = 24
        Me.Ans6.TabStop = False
        Me.Ans6.Text = "GroupBox6"
        '
        'cboAns6Vals
        '
        Me.cboAns6Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns6Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns6Vals.FormattingEnabled = True
        Me.cboAns6Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns6Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns6Vals.Name = "cboAns6Vals"
        Me.cboAns6Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns6Vals.TabIndex = 2
        '
        'Ans6ValLabel
        '
        Me.Ans6ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans6ValLabel.AutoSize = True
        Me.Ans6ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans6ValLabel.Name = "Ans6ValLabel"
        Me.Ans6ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans6ValLabel.TabIndex = 1
        Me.Ans6ValLabel.Text = "Answer Value:"
        '
        'Ans7
        '
        Me.Ans7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans7.Controls.Add(Me.cboAns7Vals)
        Me.Ans7.Controls.Add(Me.Ans7ValLabel)
        Me.Ans7.Location = New System.Drawing.Point(7, 375)
        Me.Ans7.Name = "Ans7"
        Me.Ans7.Size = New System.Drawing.Size(221, 56)
        Me.Ans7.TabIndex = 25
        Me.Ans7.TabStop = False
        Me.Ans7.Text = "GroupBox7"
        '
        'cboAns7Vals
        '
        Me.cboAns7Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns7Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns7Vals.FormattingEnabled = True
        Me.cboAns7Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns7Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns7Vals.Name = "cboAns7Vals"
        Me.cboAns7Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns7Vals.TabIndex = 2
        '
        'Ans7ValLabel
        '
        Me.Ans7ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans7ValLabel.AutoSize = True
        Me.Ans7ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans7ValLabel.Name = "Ans7ValLabel"
        Me.Ans7ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans7ValLabel.TabIndex = 1
        Me.Ans7ValLabel.Text = "Answer Value:"
        '
        'Ans8
        '
        Me.Ans8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans8.Controls.Add(Me.cboAns8Vals)
        Me.Ans8.Controls.Add(Me.Ans8ValLabel)
        Me.Ans8.Location = New System.Drawing.Point(7, 430)
        Me.Ans8.Name = "Ans8"
        Me.Ans8.Size = New System.Drawing.Size(221, 56)
        Me.Ans8.TabIndex = 26
        Me.Ans8.TabStop = False
        Me.Ans8.Text = "GroupBox8"
        '
        'cboAns8Vals
        '
        Me.cboAns8Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns8Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns8Vals.FormattingEnabled = True
        Me.cboAns8Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns8Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns8Vals.Name = "cboAns8Vals"
        Me.cboAns8Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns8Vals.TabIndex = 2
        '
        'Ans8ValLabel
        '
        Me.Ans8ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans8ValLabel.AutoSize = True
        Me.Ans8ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans8ValLabel.Name = "Ans8ValLabel"
        Me.Ans8ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans8ValLabel.TabIndex = 1
        Me.Ans8ValLabel.Text = "Answer Value:"
        '
        'Ans9
        '
        Me.Ans9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans9.Controls.Add(Me.cboAns9Vals)
        Me.Ans9.Controls.Add(Me.Ans9ValLabel)
        Me.Ans9.Location = New System.Drawing.Point(7, 485)
        Me.Ans9.Name = "Ans9"
        Me.Ans9.Size = New System.Drawing.Size(221, 56)
        Me.Ans9.TabIndex = 27
        Me.Ans9.TabStop = False
        Me.Ans9.Text = "GroupBox9"
        '
        'cboAns9Vals
        '
        Me.cboAns9Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns9Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns9Vals.FormattingEnabled = True
        Me.cboAns9Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns9Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns9Vals.Name = "cboAns9Vals"
        Me.cboAns9Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns9Vals.TabIndex = 2
        '
        'Ans9ValLabel
        '
        Me.Ans9ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans9ValLabel.AutoSize = True
        Me.Ans9ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans9ValLabel.Name = "Ans9ValLabel"
        Me.Ans9ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans9ValLabel.TabIndex = 1
        Me.Ans9ValLabel.Text = "Answer Value:"
        '
        'Ans10
        '
        Me.Ans10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans10.Controls.Add(Me.cboAns10Vals)
        Me.Ans10.Controls.Add(Me.Ans10ValLabel)
        Me.Ans10.Location = New System.Drawing.Point(7, 540)
        Me.Ans10.Name = "Ans10"
        Me.Ans10.Size = New System.Drawing.Size(221, 56)
        Me.Ans10.TabIndex = 28
        Me.Ans10.TabStop = False
        Me.Ans10.Text = "GroupBox10"
        '
        'cboAns10Vals
        '
        Me.cboAns10Vals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAns10Vals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAns10Vals.FormattingEnabled = True
        Me.cboAns10Vals.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect", "Set Points"})
        Me.cboAns10Vals.Location = New System.Drawing.Point(52, 32)
        Me.cboAns10Vals.Name = "cboAns10Vals"
        Me.cboAns10Vals.Size = New System.Drawing.Size(108, 21)
        Me.cboAns10Vals.TabIndex = 2
        '
        'Ans10ValLabel
        '
        Me.Ans10ValLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ans10ValLabel.AutoSize = True
        Me.Ans10ValLabel.Location = New System.Drawing.Point(72, 16)
        Me.Ans10ValLabel.Name = "Ans10ValLabel"
        Me.Ans10ValLabel.Size = New System.Drawing.Size(75, 13)
        Me.Ans10ValLabel.TabIndex = 1
        Me.Ans10ValLabel.Text = "Answer Value:"
        '
        'ContextTaskPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.Ans1)
        Me.Controls.Add(Me.Ans2)
        Me.Controls.Add(Me.Ans3)
        Me.Controls.Add(Me.Ans4)
        Me.Controls.Add(Me.Ans5)
        Me.Controls.Add(Me.Ans6)
        Me.Controls.Add(Me.Ans7)
        Me.Controls.Add(Me.Ans8)
        Me.Controls.Add(Me.Ans9)
        Me.Controls.Add(Me.Ans10)
        Me.MinimumSize = New System.Drawing.Size(235, 600)
        Me.Name = "ContextTaskPane"
        Me.Size = New System.Drawing.Size(235, 600)
        Me.Ans1.ResumeLayout(False)
        Me.Ans1.PerformLayout()
        Me.Ans2.ResumeLayout(False)
        Me.Ans2.PerformLayout()
        Me.Ans3.ResumeLayout(False)
        Me.Ans3.PerformLayout()
        Me.Ans4.ResumeLayout(False)
        Me.Ans4.PerformLayout()
        Me.Ans5.ResumeLayout(False)
        Me.Ans5.PerformLayout()
        Me.Ans6.ResumeLayout(False)
        Me.Ans6.PerformLayout()
        Me.Ans7.ResumeLayout(False)
        Me.Ans7.PerformLayout()
        Me.Ans8.ResumeLayout(False)
        Me.Ans8.PerformLayout()
        Me.Ans9.ResumeLayout(False)
        Me.Ans9.PerformLayout()
        Me.Ans10.ResumeLayout(False)
        Me.Ans10.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Ans1ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns1Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents Ans2 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans2ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns2Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans3 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans3ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns3Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans4 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans4ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns4Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans5 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans5ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns5Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans6 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans6ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns6Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans7 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans7ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns7Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans8 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans8ValLabel As System.Windows.Forms.Label
    Friend WithEvents Ans9 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans9ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns9Vals As System.Windows.Forms.ComboBox
    Friend WithEvents Ans10 As System.Windows.Forms.GroupBox
    Friend WithEvents Ans10ValLabel As System.Windows.Forms.Label
    Friend WithEvents cboAns10Vals As System.Windows.Forms.ComboBox
    Friend WithEvents cboAns8Vals As System.Windows.Forms.ComboBox

End Class
