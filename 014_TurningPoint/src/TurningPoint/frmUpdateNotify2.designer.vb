Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateNotify2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateNotify2))
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.lnkReleaseNotes = New System.Windows.Forms.LinkLabel
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblRelease2 = New System.Windows.Forms.Label
        Me.lblSize2 = New System.Windows.Forms.Label
        Me.lblFileSize2 = New System.Windows.Forms.Label
        Me.lblFileSize1 = New System.Windows.Forms.Label
        Me.lblversion2 = New System.Windows.Forms.Label
        Me.lblversion1 = New System.Windows.Forms.Label
        Me.lblProduct2 = New System.Windows.Forms.Label
        Me.lblProduct1 = New System.Windows.Forms.Label
        Me.chkAutoUpdate = New System.Windows.Forms.CheckBox
        Me.lblUpdate = New TurningPoint.TPTitleSeparator
        Me.lblCurrentVersion = New TurningPoint.TPTitleSeparator
        Me.lblHeader = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Controls.Add(Me.lnkReleaseNotes)
        Me.TpOrangePanel1.Controls.Add(Me.lblDate)
        Me.TpOrangePanel1.Controls.Add(Me.lblRelease2)
        Me.TpOrangePanel1.Controls.Add(Me.lblSize2)
        Me.TpOrangePanel1.Controls.Add(Me.lblFileSize2)
        Me.TpOrangePanel1.Controls.Add(Me.lblFileSize1)
        Me.TpOrangePanel1.Controls.Add(Me.lblversion2)
        Me.TpOrangePanel1.Controls.Add(Me.lblversion1)
        Me.TpOrangePanel1.Controls.Add(Me.lblProduct2)
        Me.TpOrangePanel1.Controls.Add(Me.lblProduct1)
        Me.TpOrangePanel1.Controls.Add(Me.chkAutoUpdate)
        Me.TpOrangePanel1.Controls.Add(Me.lblUpdate)
        Me.TpOrangePanel1.Controls.Add(Me.lblCurrentVersion)
        Me.TpOrangePanel1.Controls.Add(Me.lblHeader)
        Me.TpOrangePanel1.Controls.Add(Me.btnCancel)
        Me.TpOrangePanel1.Controls.Add(Me.btnUpdate)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(529, 336)
        Me.TpOrangePanel1.TabIndex = 72
        '
        'lnkReleaseNotes
        '
        Me.lnkReleaseNotes.AutoSize = True
        Me.lnkReleaseNotes.BackColor = System.Drawing.Color.White
        Me.lnkReleaseNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lnkReleaseNotes.Location = New System.Drawing.Point(289, 198)
        Me.lnkReleaseNotes.Name = "lnkReleaseNotes"
        Me.lnkReleaseNotes.Size = New System.Drawing.Size(114, 20)
        Me.lnkReleaseNotes.TabIndex = 51
        Me.lnkReleaseNotes.TabStop = True
        Me.lnkReleaseNotes.Text = "Release Notes"
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.BackColor = System.Drawing.Color.White
        Me.lblDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.Location = New System.Drawing.Point(367, 229)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(51, 20)
        Me.lblDate.TabIndex = 50
        Me.lblDate.Text = "30MB"
        '
        'lblRelease2
        '
        Me.lblRelease2.AutoSize = True
        Me.lblRelease2.BackColor = System.Drawing.Color.White
        Me.lblRelease2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRelease2.Location = New System.Drawing.Point(289, 229)
        Me.lblRelease2.Name = "lblRelease2"
        Me.lblRelease2.Size = New System.Drawing.Size(72, 20)
        Me.lblRelease2.TabIndex = 49
        Me.lblRelease2.Text = "Release:"
        '
        'lblSize2
        '
        Me.lblSize2.AutoSize = True
        Me.lblSize2.BackColor = System.Drawing.Color.White
        Me.lblSize2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSize2.Location = New System.Drawing.Point(188, 229)
        Me.lblSize2.Name = "lblSize2"
        Me.lblSize2.Size = New System.Drawing.Size(51, 20)
        Me.lblSize2.TabIndex = 48
        Me.lblSize2.Text = "30MB"
        Me.lblSize2.Visible = False
        '
        'lblFileSize2
        '
        Me.lblFileSize2.AutoSize = True
        Me.lblFileSize2.BackColor = System.Drawing.Color.White
        Me.lblFileSize2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileSize2.Location = New System.Drawing.Point(89, 229)
        Me.lblFileSize2.Name = "lblFileSize2"
        Me.lblFileSize2.Size = New System.Drawing.Size(73, 20)
        Me.lblFileSize2.TabIndex = 47
        Me.lblFileSize2.Text = "File Size:"
        '
        'lblFileSize1
        '
        Me.lblFileSize1.AutoSize = True
        Me.lblFileSize1.BackColor = System.Drawing.Color.White
        Me.lblFileSize1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileSize1.Location = New System.Drawing.Point(289, 114)
        Me.lblFileSize1.Name = "lblFileSize1"
        Me.lblFileSize1.Size = New System.Drawing.Size(73, 20)
        Me.lblFileSize1.TabIndex = 46
        Me.lblFileSize1.Text = "File Size:"
        Me.lblFileSize1.Visible = False
        '
        'lblversion2
        '
        Me.lblversion2.AutoSize = True
        Me.lblversion2.BackColor = System.Drawing.Color.White
        Me.lblversion2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblversion2.Location = New System.Drawing.Point(182, 198)
        Me.lblversion2.Name = "lblversion2"
        Me.lblversion2.Size = New System.Drawing.Size(57, 20)
        Me.lblversion2.TabIndex = 45
        Me.lblversion2.Text = "1.0.0.0"
        '
        'lblversion1
        '
        Me.lblversion1.AutoSize = True
        Me.lblversion1.BackColor = System.Drawing.Color.White
        Me.lblversion1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblversion1.Location = New System.Drawing.Point(182, 114)
        Me.lblversion1.Name = "lblversion1"
        Me.lblversion1.Size = New System.Drawing.Size(57, 20)
        Me.lblversion1.TabIndex = 44
        Me.lblversion1.Text = "1.0.0.0"
        '
        'lblProduct2
        '
        Me.lblProduct2.AutoSize = True
        Me.lblProduct2.BackColor = System.Drawing.Color.White
        Me.lblProduct2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProduct2.Location = New System.Drawing.Point(60, 198)
        Me.lblProduct2.Name = "lblProduct2"
        Me.lblProduct2.Size = New System.Drawing.Size(102, 20)
        Me.lblProduct2.TabIndex = 43
        Me.lblProduct2.Text = "TurningPoint:"
        '
        'lblProduct1
        '
        Me.lblProduct1.AutoSize = True
        Me.lblProduct1.BackColor = System.Drawing.Color.White
        Me.lblProduct1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProduct1.Location = New System.Drawing.Point(60, 114)
        Me.lblProduct1.Name = "lblProduct1"
        Me.lblProduct1.Size = New System.Drawing.Size(102, 20)
        Me.lblProduct1.TabIndex = 42
        Me.lblProduct1.Text = "TurningPoint:"
        '
        'chkAutoUpdate
        '
        Me.chkAutoUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoUpdate.BackColor = System.Drawing.Color.White
        Me.chkAutoUpdate.Location = New System.Drawing.Point(45, 292)
        Me.chkAutoUpdate.Name = "chkAutoUpdate"
        Me.chkAutoUpdate.Size = New System.Drawing.Size(295, 33)
        Me.chkAutoUpdate.TabIndex = 41
        Me.chkAutoUpdate.Text = "Automatically check for updates in the future"
        Me.chkAutoUpdate.UseVisualStyleBackColor = False
        '
        'lblUpdate
        '
        Me.lblUpdate.BackColor = System.Drawing.Color.Transparent
        Me.lblUpdate.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdate.ForeColor = System.Drawing.Color.Black
        Me.lblUpdate.Gradient = True
        Me.lblUpdate.LineThickness = 1.0R
        Me.lblUpdate.Location = New System.Drawing.Point(44, 156)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(459, 42)
        Me.lblUpdate.TabIndex = 40
        Me.lblUpdate.Text = "Update"
        Me.lblUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentVersion
        '
        Me.lblCurrentVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblCurrentVersion.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentVersion.ForeColor = System.Drawing.Color.Black
        Me.lblCurrentVersion.Gradient = True
        Me.lblCurrentVersion.LineThickness = 1.0R
        Me.lblCurrentVersion.Location = New System.Drawing.Point(44, 75)
        Me.lblCurrentVersion.Name = "lblCurrentVersion"
        Me.lblCurrentVersion.Size = New System.Drawing.Size(459, 42)
        Me.lblCurrentVersion.TabIndex = 39
        Me.lblCurrentVersion.Text = "Current Version"
        Me.lblCurrentVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.White
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHeader.Location = New System.Drawing.Point(40, 33)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(463, 24)
        Me.lblHeader.TabIndex = 38
        Me.lblHeader.Text = "Updates are available!"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(349, 297)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(429, 297)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(74, 24)
        Me.btnUpdate.TabIndex = 0
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'frmUpdateNotify2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(528, 337)
        Me.ControlBox = False
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpdateNotify2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TurningPoint"
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.TpOrangePanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblCurrentVersion As TurningPoint.TPTitleSeparator
    Friend WithEvents lblUpdate As TurningPoint.TPTitleSeparator
    Friend WithEvents chkAutoUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents lblProduct2 As System.Windows.Forms.Label
    Friend WithEvents lblProduct1 As System.Windows.Forms.Label
    Friend WithEvents lblFileSize1 As System.Windows.Forms.Label
    Friend WithEvents lblversion2 As System.Windows.Forms.Label
    Friend WithEvents lblversion1 As System.Windows.Forms.Label
    Friend WithEvents lblFileSize2 As System.Windows.Forms.Label
    Friend WithEvents lblSize2 As System.Windows.Forms.Label
    Friend WithEvents lblRelease2 As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lnkReleaseNotes As System.Windows.Forms.LinkLabel
End Class
End Namespace
