Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTurningTalk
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTurningTalk))
        Me.wbTTown = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'wbTTown
        '
        Me.wbTTown.AllowNavigation = False
        Me.wbTTown.AllowWebBrowserDrop = False
        Me.wbTTown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbTTown.IsWebBrowserContextMenuEnabled = False
        Me.wbTTown.Location = New System.Drawing.Point(0, 0)
        Me.wbTTown.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbTTown.Name = "wbTTown"
        Me.wbTTown.ScriptErrorsSuppressed = True
        Me.wbTTown.Size = New System.Drawing.Size(900, 580)
        Me.wbTTown.TabIndex = 1
        Me.wbTTown.Url = New System.Uri("http://www.usercommunity.example", System.UriKind.Absolute)
        '
        'frmTurningTalk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 580)
        Me.Controls.Add(Me.wbTTown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(1025, 650)
        Me.MinimumSize = New System.Drawing.Size(900, 580)
        Me.Name = "frmTurningTalk"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wbTTown As System.Windows.Forms.WebBrowser
End Class
End Namespace
