Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuthentication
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAuthentication))
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnDeny = New System.Windows.Forms.Button()
        Me.cmbCode1 = New System.Windows.Forms.ComboBox()
        Me.cmbCode2 = New System.Windows.Forms.ComboBox()
        Me.cmbCode3 = New System.Windows.Forms.ComboBox()
        Me.cmbCode4 = New System.Windows.Forms.ComboBox()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lblDirections = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.Enabled = False
        Me.btnAccept.Location = New System.Drawing.Point(181, 226)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(62, 28)
        Me.btnAccept.TabIndex = 4
        Me.btnAccept.TabStop = False
        Me.btnAccept.Text = "Accept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnDeny
        '
        Me.btnDeny.Location = New System.Drawing.Point(254, 226)
        Me.btnDeny.Name = "btnDeny"
        Me.btnDeny.Size = New System.Drawing.Size(62, 28)
        Me.btnDeny.TabIndex = 5
        Me.btnDeny.Text = "Deny"
        Me.btnDeny.UseVisualStyleBackColor = True
        '
        'cmbCode1
        '
        Me.cmbCode1.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCode1.FormatString = "N0"
        Me.cmbCode1.FormattingEnabled = True
        Me.cmbCode1.Location = New System.Drawing.Point(13, 132)
        Me.cmbCode1.MaxDropDownItems = 10
        Me.cmbCode1.MaxLength = 1
        Me.cmbCode1.Name = "cmbCode1"
        Me.cmbCode1.Size = New System.Drawing.Size(67, 63)
        Me.cmbCode1.TabIndex = 0
        '
        'cmbCode2
        '
        Me.cmbCode2.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCode2.FormatString = "N0"
        Me.cmbCode2.FormattingEnabled = True
        Me.cmbCode2.Location = New System.Drawing.Point(86, 132)
        Me.cmbCode2.MaxDropDownItems = 10
        Me.cmbCode2.MaxLength = 1
        Me.cmbCode2.Name = "cmbCode2"
        Me.cmbCode2.Size = New System.Drawing.Size(73, 63)
        Me.cmbCode2.TabIndex = 1
        '
        'cmbCode3
        '
        Me.cmbCode3.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCode3.FormatString = "N0"
        Me.cmbCode3.FormattingEnabled = True
        Me.cmbCode3.Location = New System.Drawing.Point(165, 132)
        Me.cmbCode3.MaxDropDownItems = 10
        Me.cmbCode3.MaxLength = 1
        Me.cmbCode3.Name = "cmbCode3"
        Me.cmbCode3.Size = New System.Drawing.Size(79, 63)
        Me.cmbCode3.TabIndex = 2
        '
        'cmbCode4
        '
        Me.cmbCode4.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCode4.FormatString = "N0"
        Me.cmbCode4.FormattingEnabled = True
        Me.cmbCode4.Location = New System.Drawing.Point(250, 132)
        Me.cmbCode4.MaxDropDownItems = 10
        Me.cmbCode4.MaxLength = 1
        Me.cmbCode4.Name = "cmbCode4"
        Me.cmbCode4.Size = New System.Drawing.Size(67, 63)
        Me.cmbCode4.TabIndex = 3
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.lblDirections)
        Me.pnlMain.Controls.Add(Me.cmbCode3)
        Me.pnlMain.Controls.Add(Me.cmbCode4)
        Me.pnlMain.Controls.Add(Me.cmbCode1)
        Me.pnlMain.Controls.Add(Me.cmbCode2)
        Me.pnlMain.ForeColor = System.Drawing.Color.White
        Me.pnlMain.Location = New System.Drawing.Point(-1, 4)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(330, 216)
        Me.pnlMain.TabIndex = 6
        '
        'lblDirections
        '
        Me.lblDirections.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirections.ForeColor = System.Drawing.Color.Black
        Me.lblDirections.Location = New System.Drawing.Point(13, 17)
        Me.lblDirections.Name = "lblDirections"
        Me.lblDirections.Size = New System.Drawing.Size(304, 100)
        Me.lblDirections.TabIndex = 4
        Me.lblDirections.Text = "Directions go here:"
        '
        'frmAuthentication
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(327, 264)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.btnDeny)
        Me.Controls.Add(Me.btnAccept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(333, 289)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(333, 289)
        Me.Name = "frmAuthentication"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAuthentication"
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnDeny As System.Windows.Forms.Button
    Friend WithEvents cmbCode1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCode2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCode3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCode4 As System.Windows.Forms.ComboBox
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblDirections As System.Windows.Forms.Label
End Class
End Namespace
