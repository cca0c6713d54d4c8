Namespace TurningPoint
Partial Class frmDevices
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDevices))
        Me.btnDone = New System.Windows.Forms.Button
        Me.lblNo = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lstDevices = New System.Windows.Forms.ListBox
        Me.tmrDim = New System.Windows.Forms.Timer(Me.components)
        Me.optLicensed = New System.Windows.Forms.RadioButton
        Me.optUnlicensed = New System.Windows.Forms.RadioButton
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDone
        '
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDone.Location = New System.Drawing.Point(312, 310)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 5
        Me.btnDone.Text = "Done"
        '
        'lblNo
        '
        Me.lblNo.BackColor = System.Drawing.SystemColors.Window
        Me.lblNo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNo.Location = New System.Drawing.Point(89, 120)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(192, 49)
        Me.lblNo.TabIndex = 1
        Me.lblNo.Text = "No devices were found."
        Me.lblNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblNo)
        Me.Panel1.Controls.Add(Me.lstDevices)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(400, 296)
        Me.Panel1.TabIndex = 7
        '
        'lstDevices
        '
        Me.lstDevices.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstDevices.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDevices.ItemHeight = 16
        Me.lstDevices.Location = New System.Drawing.Point(7, 7)
        Me.lstDevices.Name = "lstDevices"
        Me.lstDevices.ScrollAlwaysVisible = True
        Me.lstDevices.Size = New System.Drawing.Size(384, 274)
        Me.lstDevices.TabIndex = 3
        '
        'tmrDim
        '
        Me.tmrDim.Interval = 500
        '
        'optLicensed
        '
        Me.optLicensed.Checked = True
        Me.optLicensed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optLicensed.Location = New System.Drawing.Point(7, 303)
        Me.optLicensed.Name = "optLicensed"
        Me.optLicensed.Size = New System.Drawing.Size(130, 41)
        Me.optLicensed.TabIndex = 8
        Me.optLicensed.TabStop = True
        Me.optLicensed.Text = "Licensed Devices"
        '
        'optUnlicensed
        '
        Me.optUnlicensed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUnlicensed.Location = New System.Drawing.Point(141, 303)
        Me.optUnlicensed.Name = "optUnlicensed"
        Me.optUnlicensed.Size = New System.Drawing.Size(155, 41)
        Me.optUnlicensed.TabIndex = 9
        Me.optUnlicensed.Text = "Unlicensed Devices"
        '
        'frmDevices
        '
        Me.AcceptButton = Me.btnDone
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(398, 346)
        Me.Controls.Add(Me.optUnlicensed)
        Me.Controls.Add(Me.optLicensed)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDevices"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TurningPoint - Enterprise Manager Device List"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblNo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tmrDim As System.Windows.Forms.Timer
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents lstDevices As System.Windows.Forms.ListBox
    Friend WithEvents optLicensed As System.Windows.Forms.RadioButton
    Friend WithEvents optUnlicensed As System.Windows.Forms.RadioButton
End Class
End Namespace
