Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuestionPoint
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuestionPoint))
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnUpdateParserTemplate = New System.Windows.Forms.Button()
        Me.btnBuildSlides = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.tvwQuesToAdd = New System.Windows.Forms.TreeView()
        Me.csmQues = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveQuestionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveAllQuestionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbrAddRemove = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.tvwContent = New System.Windows.Forms.TreeView()
        Me.cmsContent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddQuestionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddAllQuestionsInViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.tvwStans = New System.Windows.Forms.TreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboTopic = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboState = New System.Windows.Forms.ComboBox()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.cboGrade = New System.Windows.Forms.ComboBox()
        Me.lblDisplay = New System.Windows.Forms.Label()
        Me.lblContent = New System.Windows.Forms.Label()
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblChartColors = New System.Windows.Forms.Label()
        Me.cboChartColors = New System.Windows.Forms.ComboBox()
        Me.cboCorrectAnsInd = New System.Windows.Forms.ComboBox()
        Me.lblCorrectAnsInd = New System.Windows.Forms.Label()
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.csmQues.SuspendLayout()
        Me.cmsContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnUpdateParserTemplate)
        Me.Panel1.Controls.Add(Me.btnBuildSlides)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 562)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(992, 42)
        Me.Panel1.TabIndex = 51
        '
        'btnUpdateParserTemplate
        '
        Me.btnUpdateParserTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateParserTemplate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUpdateParserTemplate.Location = New System.Drawing.Point(12, 11)
        Me.btnUpdateParserTemplate.Name = "btnUpdateParserTemplate"
        Me.btnUpdateParserTemplate.Size = New System.Drawing.Size(192, 24)
        Me.btnUpdateParserTemplate.TabIndex = 8
        Me.btnUpdateParserTemplate.Text = "Update Parser Template"
        Me.btnUpdateParserTemplate.Visible = False
        '
        'btnBuildSlides
        '
        Me.btnBuildSlides.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBuildSlides.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBuildSlides.Location = New System.Drawing.Point(741, 11)
        Me.btnBuildSlides.Name = "btnBuildSlides"
        Me.btnBuildSlides.Size = New System.Drawing.Size(125, 24)
        Me.btnBuildSlides.TabIndex = 7
        Me.btnBuildSlides.Text = "Build Slides"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(880, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 24)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.cboTopic)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.cboState)
        Me.Panel3.Controls.Add(Me.cboSubject)
        Me.Panel3.Controls.Add(Me.cboGrade)
        Me.Panel3.Location = New System.Drawing.Point(16, 15)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(962, 467)
        Me.Panel3.TabIndex = 52
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.tbrAddRemove)
        Me.Panel2.Controls.Add(Me.Splitter2)
        Me.Panel2.Controls.Add(Me.tvwContent)
        Me.Panel2.Controls.Add(Me.Splitter1)
        Me.Panel2.Controls.Add(Me.tvwStans)
        Me.Panel2.Location = New System.Drawing.Point(7, 102)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(950, 362)
        Me.Panel2.TabIndex = 28
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.tvwQuesToAdd)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(593, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(357, 362)
        Me.Panel4.TabIndex = 29
        '
        'tvwQuesToAdd
        '
        Me.tvwQuesToAdd.AllowDrop = True
        Me.tvwQuesToAdd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwQuesToAdd.ContextMenuStrip = Me.csmQues
        Me.tvwQuesToAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwQuesToAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwQuesToAdd.HideSelection = False
        Me.tvwQuesToAdd.Location = New System.Drawing.Point(0, 0)
        Me.tvwQuesToAdd.Name = "tvwQuesToAdd"
        Me.tvwQuesToAdd.ShowNodeToolTips = True
        Me.tvwQuesToAdd.ShowRootLines = False
        Me.tvwQuesToAdd.Size = New System.Drawing.Size(355, 360)
        Me.tvwQuesToAdd.TabIndex = 11
        '
        'csmQues
        '
        Me.csmQues.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveQuestionToolStripMenuItem, Me.RemoveAllQuestionsToolStripMenuItem})
        Me.csmQues.Name = "cmsContent"
        Me.csmQues.Size = New System.Drawing.Size(179, 48)
        '
        'RemoveQuestionToolStripMenuItem
        '
        Me.RemoveQuestionToolStripMenuItem.Name = "RemoveQuestionToolStripMenuItem"
        Me.RemoveQuestionToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.RemoveQuestionToolStripMenuItem.Text = "Remove Question"
        '
        'RemoveAllQuestionsToolStripMenuItem
        '
        Me.RemoveAllQuestionsToolStripMenuItem.Name = "RemoveAllQuestionsToolStripMenuItem"
        Me.RemoveAllQuestionsToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.RemoveAllQuestionsToolStripMenuItem.Text = "Remove All Questions"
        '
        'tbrAddRemove
        '
        Me.tbrAddRemove.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbrAddRemove.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrAddRemove.AutoSize = False
        Me.tbrAddRemove.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton5})
        Me.tbrAddRemove.Divider = False
        Me.tbrAddRemove.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrAddRemove.DropDownArrows = True
        Me.tbrAddRemove.ImageList = Me.ImageList2
        Me.tbrAddRemove.Location = New System.Drawing.Point(571, 160)
        Me.tbrAddRemove.Name = "tbrAddRemove"
        Me.tbrAddRemove.ShowToolTips = True
        Me.tbrAddRemove.Size = New System.Drawing.Size(24, 23)
        Me.tbrAddRemove.TabIndex = 35
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 1
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.ToolTipText = "Add the selected question"
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(566, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(27, 362)
        Me.Splitter2.TabIndex = 9
        Me.Splitter2.TabStop = False
        '
        'tvwContent
        '
        Me.tvwContent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwContent.ContextMenuStrip = Me.cmsContent
        Me.tvwContent.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwContent.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwContent.HideSelection = False
        Me.tvwContent.Location = New System.Drawing.Point(354, 0)
        Me.tvwContent.Name = "tvwContent"
        Me.tvwContent.ShowNodeToolTips = True
        Me.tvwContent.ShowRootLines = False
        Me.tvwContent.Size = New System.Drawing.Size(212, 362)
        Me.tvwContent.TabIndex = 8
        '
        'cmsContent
        '
        Me.cmsContent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddQuestionToolStripMenuItem, Me.AddAllQuestionsInViewToolStripMenuItem})
        Me.cmsContent.Name = "cmsContent"
        Me.cmsContent.Size = New System.Drawing.Size(195, 48)
        '
        'AddQuestionToolStripMenuItem
        '
        Me.AddQuestionToolStripMenuItem.Name = "AddQuestionToolStripMenuItem"
        Me.AddQuestionToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AddQuestionToolStripMenuItem.Text = "Add Question"
        '
        'AddAllQuestionsInViewToolStripMenuItem
        '
        Me.AddAllQuestionsInViewToolStripMenuItem.Name = "AddAllQuestionsInViewToolStripMenuItem"
        Me.AddAllQuestionsInViewToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AddAllQuestionsInViewToolStripMenuItem.Text = "Add All Questions in View"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(344, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(10, 362)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'tvwStans
        '
        Me.tvwStans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwStans.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwStans.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwStans.HideSelection = False
        Me.tvwStans.ImageIndex = 0
        Me.tvwStans.ImageList = Me.ImageList1
        Me.tvwStans.Location = New System.Drawing.Point(0, 0)
        Me.tvwStans.Name = "tvwStans"
        Me.tvwStans.SelectedImageIndex = 0
        Me.tvwStans.ShowLines = False
        Me.tvwStans.ShowRootLines = False
        Me.tvwStans.Size = New System.Drawing.Size(344, 362)
        Me.tvwStans.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 86)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Standards"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(291, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(187, 45)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Select a type..."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cboTopic
        '
        Me.cboTopic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTopic.FormattingEnabled = True
        Me.cboTopic.Location = New System.Drawing.Point(294, 50)
        Me.cboTopic.Name = "cboTopic"
        Me.cboTopic.Size = New System.Drawing.Size(187, 21)
        Me.cboTopic.TabIndex = 25
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(686, 2)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(187, 45)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Select a grade level..."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(487, 2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(187, 45)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Select a subject..."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(95, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(187, 45)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Select a state..."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cboState
        '
        Me.cboState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboState.FormattingEnabled = True
        Me.cboState.Location = New System.Drawing.Point(98, 50)
        Me.cboState.Name = "cboState"
        Me.cboState.Size = New System.Drawing.Size(187, 21)
        Me.cboState.TabIndex = 21
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(490, 50)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(187, 21)
        Me.cboSubject.TabIndex = 20
        '
        'cboGrade
        '
        Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGrade.FormattingEnabled = True
        Me.cboGrade.Location = New System.Drawing.Point(686, 50)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.Size = New System.Drawing.Size(187, 21)
        Me.cboGrade.TabIndex = 19
        '
        'lblDisplay
        '
        Me.lblDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDisplay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplay.ForeColor = System.Drawing.Color.Black
        Me.lblDisplay.Location = New System.Drawing.Point(17, 485)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(956, 17)
        Me.lblDisplay.TabIndex = 53
        '
        'lblContent
        '
        Me.lblContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblContent.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblContent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblContent.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContent.ForeColor = System.Drawing.Color.Black
        Me.lblContent.Location = New System.Drawing.Point(17, 504)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Size = New System.Drawing.Size(956, 17)
        Me.lblContent.TabIndex = 63
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "")
        Me.ImageList3.Images.SetKeyName(1, "")
        '
        'lblChartColors
        '
        Me.lblChartColors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChartColors.Location = New System.Drawing.Point(287, 527)
        Me.lblChartColors.Name = "lblChartColors"
        Me.lblChartColors.Size = New System.Drawing.Size(157, 16)
        Me.lblChartColors.TabIndex = 64
        Me.lblChartColors.Text = "Chart Colors"
        Me.lblChartColors.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboChartColors
        '
        Me.cboChartColors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboChartColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartColors.FormattingEnabled = True
        Me.cboChartColors.Location = New System.Drawing.Point(447, 525)
        Me.cboChartColors.Name = "cboChartColors"
        Me.cboChartColors.Size = New System.Drawing.Size(187, 21)
        Me.cboChartColors.TabIndex = 65
        '
        'cboCorrectAnsInd
        '
        Me.cboCorrectAnsInd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCorrectAnsInd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCorrectAnsInd.FormattingEnabled = True
        Me.cboCorrectAnsInd.Location = New System.Drawing.Point(784, 525)
        Me.cboCorrectAnsInd.Name = "cboCorrectAnsInd"
        Me.cboCorrectAnsInd.Size = New System.Drawing.Size(187, 21)
        Me.cboCorrectAnsInd.TabIndex = 67
        Me.cboCorrectAnsInd.Visible = False
        '
        'lblCorrectAnsInd
        '
        Me.lblCorrectAnsInd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCorrectAnsInd.Location = New System.Drawing.Point(647, 527)
        Me.lblCorrectAnsInd.Name = "lblCorrectAnsInd"
        Me.lblCorrectAnsInd.Size = New System.Drawing.Size(135, 16)
        Me.lblCorrectAnsInd.TabIndex = 66
        Me.lblCorrectAnsInd.Text = "Correct Answer Indicator"
        Me.lblCorrectAnsInd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCorrectAnsInd.Visible = False
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(992, 562)
        Me.TpOrangePanel1.TabIndex = 68
        '
        'frmQuestionPoint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(992, 604)
        Me.Controls.Add(Me.cboCorrectAnsInd)
        Me.Controls.Add(Me.lblCorrectAnsInd)
        Me.Controls.Add(Me.cboChartColors)
        Me.Controls.Add(Me.lblChartColors)
        Me.Controls.Add(Me.lblContent)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1000, 631)
        Me.Name = "frmQuestionPoint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QuestionPoint"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.csmQues.ResumeLayout(False)
        Me.cmsContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboTopic As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboState As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cboGrade As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tvwStans As System.Windows.Forms.TreeView
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblContent As System.Windows.Forms.Label
    Friend WithEvents tbrAddRemove As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents cmsContent As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddQuestionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddAllQuestionsInViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents csmQues As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveQuestionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveAllQuestionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnBuildSlides As System.Windows.Forms.Button
    Friend WithEvents lblChartColors As System.Windows.Forms.Label
    Friend WithEvents cboChartColors As System.Windows.Forms.ComboBox
    Friend WithEvents cboCorrectAnsInd As System.Windows.Forms.ComboBox
    Friend WithEvents lblCorrectAnsInd As System.Windows.Forms.Label
    Friend WithEvents btnUpdateParserTemplate As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents tvwQuesToAdd As System.Windows.Forms.TreeView
    Friend WithEvents tvwContent As System.Windows.Forms.TreeView
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
End Class
End Namespace
