<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TPActionPane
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
        Me.gbSlideOpts = New System.Windows.Forms.GroupBox()
        Me.tsSlideOpts = New System.Windows.Forms.ToolStrip()
        Me.btnDemographic = New System.Windows.Forms.ToolStripButton()
        Me.btnPriorityRanking = New System.Windows.Forms.ToolStripButton()
        Me.btnSettings = New System.Windows.Forms.ToolStripButton()
        Me.btnStandards = New System.Windows.Forms.ToolStripButton()
        Me.gbSessionOpts = New System.Windows.Forms.GroupBox()
        Me.lblPList = New System.Windows.Forms.Label()
        Me.cboPList = New System.Windows.Forms.ComboBox()
        Me.gbDefaultVals = New System.Windows.Forms.GroupBox()
        Me.lblCorrectVal = New System.Windows.Forms.Label()
        Me.txtCorrectVal = New System.Windows.Forms.TextBox()
        Me.lblIncorrectVal = New System.Windows.Forms.Label()
        Me.txtIncorrectVal = New System.Windows.Forms.TextBox()
        Me.gbMultipleResponse = New System.Windows.Forms.GroupBox()
        Me.nudResponses = New System.Windows.Forms.NumericUpDown()
        Me.gbClearAnswers = New System.Windows.Forms.GroupBox()
        Me.gbAnsVals = New System.Windows.Forms.GroupBox()
        Me.gbFIBSlide = New System.Windows.Forms.GroupBox()
        Me.lblFIBVal = New System.Windows.Forms.Label()
        Me.cboFIBVal = New System.Windows.Forms.ComboBox()
        Me.lblKeywords = New System.Windows.Forms.Label()
        Me.txtKeywords = New System.Windows.Forms.TextBox()
        Me.btnSetNRVals = New System.Windows.Forms.Button()
        Me.gbSlideOpts.SuspendLayout()
        Me.tsSlideOpts.SuspendLayout()
        Me.gbSessionOpts.SuspendLayout()
        Me.gbDefaultVals.SuspendLayout()
        Me.gbMultipleResponse.SuspendLayout()
        CType(Me.nudResponses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbClearAnswers.SuspendLayout()
        Me.gbAnsVals.SuspendLayout()
        Me.gbFIBSlide.SuspendLayout()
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
        Me.Ans1.Location = New System.Drawing.Point(4, 19)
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
        Me.btnClearAll.Location = New System.Drawing.Point(7, 10)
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
        Me.Ans2.Location = New System.Drawing.Point(4, 74)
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
        Me.Ans3.Location = New System.Drawing.Point(4, 130)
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
        Me.Ans4.Location = New System.Drawing.Point(4, 185)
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
        Me.Ans5.Location = New System.Drawing.Point(4, 240)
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
        Me.Ans6.Location = New System.Drawing.Point(4, 295)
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
        Me.Ans7.Location = New System.Drawing.Point(4, 350)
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
        Me.Ans8.Location = New System.Drawing.Point(4, 405)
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
        Me.Ans9.Location = New System.Drawing.Point(4, 460)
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
        Me.Ans10.Location = New System.Drawing.Point(4, 515)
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
        'gbSlideOpts
        '
        Me.gbSlideOpts.Controls.Add(Me.tsSlideOpts)
        Me.gbSlideOpts.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbSlideOpts.Name = "gbSlideOpts"
        Me.gbSlideOpts.Size = New System.Drawing.Size(235, 48)
        Me.gbSlideOpts.TabIndex = 10
        Me.gbSlideOpts.TabStop = False
        Me.gbSlideOpts.Text = "Slide Options"
        '
        'tsSlideOpts
        '
        Me.tsSlideOpts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsSlideOpts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsSlideOpts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDemographic, Me.btnPriorityRanking, Me.btnSettings, Me.btnStandards})
        Me.tsSlideOpts.Name = "tsSlideOpts"
        Me.tsSlideOpts.TabIndex = 0
        '
        'btnDemographic
        '
        Me.btnDemographic.CheckOnClick = True
        Me.btnDemographic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDemographic.Image = Global.ContextTaskPane.My.Resources.Resources.demographic
        Me.btnDemographic.Name = "btnDemographic"
        Me.btnDemographic.Text = "Demographic"
        '
        'btnPriorityRanking
        '
        Me.btnPriorityRanking.CheckOnClick = True
        Me.btnPriorityRanking.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnPriorityRanking.Name = "btnPriorityRanking"
        Me.btnPriorityRanking.Text = "Priority Ranking"
        '
        'btnSettings
        '
        Me.btnSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSettings.Image = Global.ContextTaskPane.My.Resources.Resources.Settings
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Text = "Settings"
        '
        'btnStandards
        '
        Me.btnStandards.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnStandards.Image = Global.ContextTaskPane.My.Resources.Resources.Standards
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Text = "Standards"
        '
        'gbSessionOpts
        '
        Me.gbSessionOpts.Controls.Add(Me.cboPList)
        Me.gbSessionOpts.Controls.Add(Me.lblPList)
        Me.gbSessionOpts.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbSessionOpts.Name = "gbSessionOpts"
        Me.gbSessionOpts.Size = New System.Drawing.Size(235, 64)
        Me.gbSessionOpts.TabIndex = 11
        Me.gbSessionOpts.TabStop = False
        Me.gbSessionOpts.Text = "Session Options"
        '
        'lblPList
        '
        Me.lblPList.AutoSize = True
        Me.lblPList.Location = New System.Drawing.Point(7, 17)
        Me.lblPList.Name = "lblPList"
        Me.lblPList.Text = "Participant List"
        '
        'cboPList
        '
        Me.cboPList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPList.Location = New System.Drawing.Point(7, 34)
        Me.cboPList.Name = "cboPList"
        Me.cboPList.Size = New System.Drawing.Size(221, 21)
        Me.cboPList.TabIndex = 1
        '
        'gbDefaultVals
        '
        Me.gbDefaultVals.Controls.Add(Me.txtIncorrectVal)
        Me.gbDefaultVals.Controls.Add(Me.lblIncorrectVal)
        Me.gbDefaultVals.Controls.Add(Me.txtCorrectVal)
        Me.gbDefaultVals.Controls.Add(Me.lblCorrectVal)
        Me.gbDefaultVals.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbDefaultVals.Name = "gbDefaultVals"
        Me.gbDefaultVals.Size = New System.Drawing.Size(235, 72)
        Me.gbDefaultVals.TabIndex = 12
        Me.gbDefaultVals.TabStop = False
        Me.gbDefaultVals.Text = "Default Point Values"
        '
        'lblCorrectVal
        '
        Me.lblCorrectVal.AutoSize = True
        Me.lblCorrectVal.Location = New System.Drawing.Point(7, 21)
        Me.lblCorrectVal.Name = "lblCorrectVal"
        Me.lblCorrectVal.Text = "Correct:"
        '
        'txtCorrectVal
        '
        Me.txtCorrectVal.Location = New System.Drawing.Point(100, 18)
        Me.txtCorrectVal.Name = "txtCorrectVal"
        Me.txtCorrectVal.Size = New System.Drawing.Size(80, 20)
        Me.txtCorrectVal.TabIndex = 1
        '
        'lblIncorrectVal
        '
        Me.lblIncorrectVal.AutoSize = True
        Me.lblIncorrectVal.Location = New System.Drawing.Point(7, 47)
        Me.lblIncorrectVal.Name = "lblIncorrectVal"
        Me.lblIncorrectVal.Text = "Incorrect:"
        '
        'txtIncorrectVal
        '
        Me.txtIncorrectVal.Location = New System.Drawing.Point(100, 44)
        Me.txtIncorrectVal.Name = "txtIncorrectVal"
        Me.txtIncorrectVal.Size = New System.Drawing.Size(80, 20)
        Me.txtIncorrectVal.TabIndex = 3
        '
        'gbMultipleResponse
        '
        Me.gbMultipleResponse.Controls.Add(Me.nudResponses)
        Me.gbMultipleResponse.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbMultipleResponse.Name = "gbMultipleResponse"
        Me.gbMultipleResponse.Size = New System.Drawing.Size(235, 48)
        Me.gbMultipleResponse.TabIndex = 13
        Me.gbMultipleResponse.TabStop = False
        Me.gbMultipleResponse.Text = "Multiple Response"
        '
        'nudResponses
        '
        Me.nudResponses.Location = New System.Drawing.Point(7, 19)
        Me.nudResponses.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudResponses.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudResponses.Name = "nudResponses"
        Me.nudResponses.Size = New System.Drawing.Size(60, 20)
        Me.nudResponses.TabIndex = 0
        Me.nudResponses.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'gbClearAnswers
        '
        Me.gbClearAnswers.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbClearAnswers.Name = "gbClearAnswers"
        Me.gbClearAnswers.Size = New System.Drawing.Size(235, 52)
        Me.gbClearAnswers.TabIndex = 14
        Me.gbClearAnswers.TabStop = False
        '
        'gbAnsVals
        '
        Me.gbAnsVals.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbAnsVals.Name = "gbAnsVals"
        Me.gbAnsVals.Size = New System.Drawing.Size(235, 580)
        Me.gbAnsVals.TabIndex = 15
        Me.gbAnsVals.TabStop = False
        Me.gbAnsVals.Text = "Answer Values"
        '
        'gbFIBSlide
        '
        Me.gbFIBSlide.Controls.Add(Me.btnSetNRVals)
        Me.gbFIBSlide.Controls.Add(Me.txtKeywords)
        Me.gbFIBSlide.Controls.Add(Me.lblKeywords)
        Me.gbFIBSlide.Controls.Add(Me.cboFIBVal)
        Me.gbFIBSlide.Controls.Add(Me.lblFIBVal)
        Me.gbFIBSlide.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbFIBSlide.Name = "gbFIBSlide"
        Me.gbFIBSlide.Size = New System.Drawing.Size(235, 154)
        Me.gbFIBSlide.TabIndex = 16
        Me.gbFIBSlide.TabStop = False
        Me.gbFIBSlide.Text = "Fill in the Blank Options"
        Me.gbFIBSlide.Visible = False
        '
        'lblFIBVal
        '
        Me.lblFIBVal.AutoSize = True
        Me.lblFIBVal.Location = New System.Drawing.Point(7, 19)
        Me.lblFIBVal.Name = "lblFIBVal"
        Me.lblFIBVal.Text = "Value:"
        '
        'cboFIBVal
        '
        Me.cboFIBVal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFIBVal.Items.AddRange(New Object() {"No Value", "Correct", "Incorrect"})
        Me.cboFIBVal.Location = New System.Drawing.Point(7, 35)
        Me.cboFIBVal.Name = "cboFIBVal"
        Me.cboFIBVal.Size = New System.Drawing.Size(160, 21)
        Me.cboFIBVal.TabIndex = 1
        '
        'lblKeywords
        '
        Me.lblKeywords.AutoSize = True
        Me.lblKeywords.Location = New System.Drawing.Point(7, 62)
        Me.lblKeywords.Name = "lblKeywords"
        Me.lblKeywords.Text = "Keywords:"
        '
        'txtKeywords
        '
        Me.txtKeywords.Location = New System.Drawing.Point(7, 78)
        Me.txtKeywords.Multiline = True
        Me.txtKeywords.Name = "txtKeywords"
        Me.txtKeywords.Size = New System.Drawing.Size(160, 66)
        Me.txtKeywords.TabIndex = 3
        '
        'btnSetNRVals
        '
        Me.btnSetNRVals.Location = New System.Drawing.Point(7, 60)
        Me.btnSetNRVals.Name = "btnSetNRVals"
        Me.btnSetNRVals.Size = New System.Drawing.Size(100, 25)
        Me.btnSetNRVals.TabIndex = 4
        Me.btnSetNRVals.Text = "Set Range"
        Me.btnSetNRVals.UseVisualStyleBackColor = True
        Me.btnSetNRVals.Visible = False
        '
        'TPActionPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.gbFIBSlide)
        Me.Controls.Add(Me.gbAnsVals)
        Me.Controls.Add(Me.gbClearAnswers)
        Me.Controls.Add(Me.gbMultipleResponse)
        Me.Controls.Add(Me.gbDefaultVals)
        Me.Controls.Add(Me.gbSessionOpts)
        Me.Controls.Add(Me.gbSlideOpts)
        Me.gbClearAnswers.Controls.Add(Me.btnClearAll)
        Me.gbAnsVals.Controls.Add(Me.Ans1)
        Me.gbAnsVals.Controls.Add(Me.Ans2)
        Me.gbAnsVals.Controls.Add(Me.Ans3)
        Me.gbAnsVals.Controls.Add(Me.Ans4)
        Me.gbAnsVals.Controls.Add(Me.Ans5)
        Me.gbAnsVals.Controls.Add(Me.Ans6)
        Me.gbAnsVals.Controls.Add(Me.Ans7)
        Me.gbAnsVals.Controls.Add(Me.Ans8)
        Me.gbAnsVals.Controls.Add(Me.Ans9)
        Me.gbAnsVals.Controls.Add(Me.Ans10)
        Me.MinimumSize = New System.Drawing.Size(235, 600)
        Me.Name = "TPActionPane"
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
        Me.gbSlideOpts.ResumeLayout(False)
        Me.gbSlideOpts.PerformLayout()
        Me.tsSlideOpts.ResumeLayout(False)
        Me.tsSlideOpts.PerformLayout()
        Me.gbSessionOpts.ResumeLayout(False)
        Me.gbSessionOpts.PerformLayout()
        Me.gbDefaultVals.ResumeLayout(False)
        Me.gbDefaultVals.PerformLayout()
        CType(Me.nudResponses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbMultipleResponse.ResumeLayout(False)
        Me.gbClearAnswers.ResumeLayout(False)
        Me.gbAnsVals.ResumeLayout(False)
        Me.gbFIBSlide.ResumeLayout(False)
        Me.gbFIBSlide.PerformLayout()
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
    Friend WithEvents gbSlideOpts As System.Windows.Forms.GroupBox
    Friend WithEvents tsSlideOpts As System.Windows.Forms.ToolStrip
    Friend WithEvents btnDemographic As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPriorityRanking As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStandards As System.Windows.Forms.ToolStripButton
    Friend WithEvents gbSessionOpts As System.Windows.Forms.GroupBox
    Friend WithEvents lblPList As System.Windows.Forms.Label
    Friend WithEvents cboPList As System.Windows.Forms.ComboBox
    Friend WithEvents gbDefaultVals As System.Windows.Forms.GroupBox
    Friend WithEvents lblCorrectVal As System.Windows.Forms.Label
    Friend WithEvents txtCorrectVal As System.Windows.Forms.TextBox
    Friend WithEvents lblIncorrectVal As System.Windows.Forms.Label
    Friend WithEvents txtIncorrectVal As System.Windows.Forms.TextBox
    Friend WithEvents gbMultipleResponse As System.Windows.Forms.GroupBox
    Friend WithEvents nudResponses As System.Windows.Forms.NumericUpDown
    Friend WithEvents gbClearAnswers As System.Windows.Forms.GroupBox
    Friend WithEvents gbAnsVals As System.Windows.Forms.GroupBox
    Friend WithEvents gbFIBSlide As System.Windows.Forms.GroupBox
    Friend WithEvents lblFIBVal As System.Windows.Forms.Label
    Friend WithEvents cboFIBVal As System.Windows.Forms.ComboBox
    Friend WithEvents lblKeywords As System.Windows.Forms.Label
    Friend WithEvents txtKeywords As System.Windows.Forms.TextBox
    Friend WithEvents btnSetNRVals As System.Windows.Forms.Button

End Class
