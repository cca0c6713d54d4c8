<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintList
  Inherits System.Windows.Forms.Form

  'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

  'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
  'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
  'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintList))
    Me.lvFields = New System.Windows.Forms.ListView
    Me.Fields = New System.Windows.Forms.ColumnHeader
    Me.btnPrint = New System.Windows.Forms.Button
    Me.lblTitle = New System.Windows.Forms.Label
    Me.btnChkAll = New System.Windows.Forms.Button
    Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
    Me.lblOrientation = New System.Windows.Forms.Label
    Me.cboPage = New System.Windows.Forms.ComboBox
    Me.btnPreview = New System.Windows.Forms.Button
    Me.Button1 = New System.Windows.Forms.Button
    Me.btnClose = New System.Windows.Forms.Button
    Me.TpOrangePanel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'lvFields
    '
    Me.lvFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
          Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.lvFields.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lvFields.CheckBoxes = True
    Me.lvFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Fields})
    Me.lvFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lvFields.Location = New System.Drawing.Point(15, 43)
    Me.lvFields.Name = "lvFields"
    Me.lvFields.Size = New System.Drawing.Size(425, 248)
    Me.lvFields.TabIndex = 4
    Me.lvFields.UseCompatibleStateImageBehavior = False
    Me.lvFields.View = System.Windows.Forms.View.Details
    '
    'Fields
    '
    Me.Fields.Text = ""
    Me.Fields.Width = 400
    '
    'btnPrint
    '
    Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnPrint.Location = New System.Drawing.Point(367, 333)
    Me.btnPrint.Name = "btnPrint"
    Me.btnPrint.Size = New System.Drawing.Size(80, 30)
    Me.btnPrint.TabIndex = 0
    Me.btnPrint.Text = "Print"
    Me.btnPrint.UseVisualStyleBackColor = True
    '
    'lblTitle
    '
    Me.lblTitle.BackColor = System.Drawing.Color.Transparent
    Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
    Me.lblTitle.Location = New System.Drawing.Point(15, 9)
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.Size = New System.Drawing.Size(428, 31)
    Me.lblTitle.TabIndex = 5
    Me.lblTitle.Text = "Available Participant List Fields"
    Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'btnChkAll
    '
    Me.btnChkAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnChkAll.Location = New System.Drawing.Point(15, 333)
    Me.btnChkAll.Name = "btnChkAll"
    Me.btnChkAll.Size = New System.Drawing.Size(80, 30)
    Me.btnChkAll.TabIndex = 2
    Me.btnChkAll.Text = "Check All"
    Me.btnChkAll.UseVisualStyleBackColor = True
    '
    'TpOrangePanel1
    '
    Me.TpOrangePanel1.Controls.Add(Me.lblOrientation)
    Me.TpOrangePanel1.Controls.Add(Me.cboPage)
    Me.TpOrangePanel1.Controls.Add(Me.btnPreview)
    Me.TpOrangePanel1.Controls.Add(Me.Button1)
    Me.TpOrangePanel1.Controls.Add(Me.btnClose)
    Me.TpOrangePanel1.Controls.Add(Me.btnPrint)
    Me.TpOrangePanel1.Controls.Add(Me.lblTitle)
    Me.TpOrangePanel1.Controls.Add(Me.btnChkAll)
    Me.TpOrangePanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
    Me.TpOrangePanel1.Name = "TpOrangePanel1"
    Me.TpOrangePanel1.Size = New System.Drawing.Size(463, 374)
    Me.TpOrangePanel1.TabIndex = 5
    '
    'lblOrientation
    '
    Me.lblOrientation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblOrientation.BackColor = System.Drawing.Color.Transparent
    Me.lblOrientation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblOrientation.Location = New System.Drawing.Point(44, 309)
    Me.lblOrientation.Name = "lblOrientation"
    Me.lblOrientation.Size = New System.Drawing.Size(267, 18)
    Me.lblOrientation.TabIndex = 6
    Me.lblOrientation.Text = "Orientation:"
    Me.lblOrientation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'cboPage
    '
    Me.cboPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboPage.FormattingEnabled = True
    Me.cboPage.Location = New System.Drawing.Point(317, 306)
    Me.cboPage.Name = "cboPage"
    Me.cboPage.Size = New System.Drawing.Size(130, 21)
    Me.cboPage.TabIndex = 6
    '
    'btnPreview
    '
    Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnPreview.Location = New System.Drawing.Point(281, 333)
    Me.btnPreview.Name = "btnPreview"
    Me.btnPreview.Size = New System.Drawing.Size(80, 30)
    Me.btnPreview.TabIndex = 1
    Me.btnPreview.Text = "Preview"
    Me.btnPreview.UseVisualStyleBackColor = True
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(190, 142)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(75, 23)
    Me.Button1.TabIndex = 6
    Me.Button1.Text = "Print"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'btnClose
    '
    Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnClose.Location = New System.Drawing.Point(195, 333)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(80, 30)
    Me.btnClose.TabIndex = 3
    Me.btnClose.Text = "Cancel"
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'frmPrintList
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(463, 374)
    Me.Controls.Add(Me.lvFields)
    Me.Controls.Add(Me.TpOrangePanel1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(471, 401)
    Me.Name = "frmPrintList"
    Me.Text = "Print Participant List"
    Me.TpOrangePanel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents lvFields As System.Windows.Forms.ListView
  Friend WithEvents btnPrint As System.Windows.Forms.Button
  Friend WithEvents Fields As System.Windows.Forms.ColumnHeader
  Friend WithEvents lblTitle As System.Windows.Forms.Label
  Friend WithEvents btnChkAll As System.Windows.Forms.Button
  Friend WithEvents TpOrangePanel1 As TPOrangePanel
  Friend WithEvents btnClose As System.Windows.Forms.Button
  Friend WithEvents btnPreview As System.Windows.Forms.Button
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents cboPage As System.Windows.Forms.ComboBox
  Friend WithEvents lblOrientation As System.Windows.Forms.Label
End Class
