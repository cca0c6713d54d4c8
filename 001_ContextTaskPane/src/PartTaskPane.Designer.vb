<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartTaskPane
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblCListDesc = New System.Windows.Forms.Label
        Me.lblCurPList = New System.Windows.Forms.Label
        Me.lblAvailDesc = New System.Windows.Forms.Label
        Me.lstAllLists = New System.Windows.Forms.ListBox
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnSet = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblCListDesc
        '
        Me.lblCListDesc.AutoSize = True
        Me.lblCListDesc.Location = New System.Drawing.Point(10, 9)
        Me.lblCListDesc.Name = "lblCListDesc"
        Me.lblCListDesc.Size = New System.Drawing.Size(116, 13)
        Me.lblCListDesc.TabIndex = 0
        Me.lblCListDesc.Text = "Current Participant List:"
        '
        'lblCurPList
        '
        Me.lblCurPList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurPList.BackColor = System.Drawing.Color.White
        Me.lblCurPList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCurPList.Location = New System.Drawing.Point(7, 25)
        Me.lblCurPList.Name = "lblCurPList"
        Me.lblCurPList.Size = New System.Drawing.Size(227, 22)
        Me.lblCurPList.TabIndex = 1
        Me.lblCurPList.Text = "2345678901234567890123456789012345.tpl"
        Me.lblCurPList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAvailDesc
        '
        Me.lblAvailDesc.AutoSize = True
        Me.lblAvailDesc.Location = New System.Drawing.Point(10, 58)
        Me.lblAvailDesc.Name = "lblAvailDesc"
        Me.lblAvailDesc.Size = New System.Drawing.Size(77, 13)
        Me.lblAvailDesc.TabIndex = 2
        Me.lblAvailDesc.Text = "Available Lists:"
        '
        'lstAllLists
        '
        Me.lstAllLists.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAllLists.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstAllLists.FormattingEnabled = True
        Me.lstAllLists.Location = New System.Drawing.Point(7, 74)
        Me.lstAllLists.Name = "lstAllLists"
        Me.lstAllLists.Size = New System.Drawing.Size(227, 314)
        Me.lstAllLists.TabIndex = 3
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(7, 396)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(101, 35)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import a List"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnSet
        '
        Me.btnSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSet.Location = New System.Drawing.Point(114, 396)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(120, 35)
        Me.btnSet.TabIndex = 5
        Me.btnSet.Text = "Use Selected List"
        Me.btnSet.UseVisualStyleBackColor = True
        '
        'PartTaskPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lstAllLists)
        Me.Controls.Add(Me.lblAvailDesc)
        Me.Controls.Add(Me.lblCurPList)
        Me.Controls.Add(Me.lblCListDesc)
        Me.MinimumSize = New System.Drawing.Size(240, 136)
        Me.Name = "PartTaskPane"
        Me.Size = New System.Drawing.Size(240, 438)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCListDesc As System.Windows.Forms.Label
    Friend WithEvents lblCurPList As System.Windows.Forms.Label
    Friend WithEvents lblAvailDesc As System.Windows.Forms.Label
    Friend WithEvents lstAllLists As System.Windows.Forms.ListBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnSet As System.Windows.Forms.Button

End Class
