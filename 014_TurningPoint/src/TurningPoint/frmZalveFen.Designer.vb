Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZalveFen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZalveFen))
        Me.dlgSession = New System.Windows.Forms.OpenFileDialog
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlLogin = New System.Windows.Forms.Panel
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUsername = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.pnlContext = New System.Windows.Forms.Panel
        Me.cboTerm = New System.Windows.Forms.ComboBox
        Me.pnlAssessment = New System.Windows.Forms.Panel
        Me.cboSession = New System.Windows.Forms.ComboBox
        Me.cboAssessment = New System.Windows.Forms.ComboBox
        Me.lblAssessment = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTerm = New System.Windows.Forms.Label
        Me.cboContext = New System.Windows.Forms.ComboBox
        Me.lblContext = New System.Windows.Forms.Label
        Me.lblHeader = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblWarning = New System.Windows.Forms.Label
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.pnlLogin.SuspendLayout()
        Me.pnlContext.SuspendLayout()
        Me.pnlAssessment.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dlgSession
        '
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.pnlLogin)
        Me.pnlMain.Controls.Add(Me.pnlContext)
        Me.pnlMain.Controls.Add(Me.lblHeader)
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Name = "pnlMain"
        '
        'pnlLogin
        '
        Me.pnlLogin.Controls.Add(Me.txtPassword)
        Me.pnlLogin.Controls.Add(Me.txtUsername)
        Me.pnlLogin.Controls.Add(Me.txtServer)
        Me.pnlLogin.Controls.Add(Me.lblPassword)
        Me.pnlLogin.Controls.Add(Me.lblUsername)
        Me.pnlLogin.Controls.Add(Me.lblServer)
        resources.ApplyResources(Me.pnlLogin, "pnlLogin")
        Me.pnlLogin.Name = "pnlLogin"
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.txtPassword.Name = "txtPassword"
        '
        'txtUsername
        '
        Me.txtUsername.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtUsername, "txtUsername")
        Me.txtUsername.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.txtUsername.Name = "txtUsername"
        '
        'txtServer
        '
        Me.txtServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtServer, "txtServer")
        Me.txtServer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.txtServer.Name = "txtServer"
        '
        'lblPassword
        '
        Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.ForeColor = System.Drawing.Color.Black
        Me.lblPassword.Name = "lblPassword"
        '
        'lblUsername
        '
        Me.lblUsername.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblUsername, "lblUsername")
        Me.lblUsername.ForeColor = System.Drawing.Color.Black
        Me.lblUsername.Name = "lblUsername"
        '
        'lblServer
        '
        Me.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblServer, "lblServer")
        Me.lblServer.ForeColor = System.Drawing.Color.Black
        Me.lblServer.Name = "lblServer"
        '
        'pnlContext
        '
        Me.pnlContext.Controls.Add(Me.cboTerm)
        Me.pnlContext.Controls.Add(Me.pnlAssessment)
        Me.pnlContext.Controls.Add(Me.lblTerm)
        Me.pnlContext.Controls.Add(Me.cboContext)
        Me.pnlContext.Controls.Add(Me.lblContext)
        resources.ApplyResources(Me.pnlContext, "pnlContext")
        Me.pnlContext.Name = "pnlContext"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.FormattingEnabled = True
        resources.ApplyResources(Me.cboTerm, "cboTerm")
        Me.cboTerm.Name = "cboTerm"
        '
        'pnlAssessment
        '
        Me.pnlAssessment.Controls.Add(Me.cboSession)
        Me.pnlAssessment.Controls.Add(Me.cboAssessment)
        Me.pnlAssessment.Controls.Add(Me.lblAssessment)
        Me.pnlAssessment.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.pnlAssessment, "pnlAssessment")
        Me.pnlAssessment.Name = "pnlAssessment"
        '
        'cboSession
        '
        Me.cboSession.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSession.FormattingEnabled = True
        resources.ApplyResources(Me.cboSession, "cboSession")
        Me.cboSession.Name = "cboSession"
        '
        'cboAssessment
        '
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.FormattingEnabled = True
        resources.ApplyResources(Me.cboAssessment, "cboAssessment")
        Me.cboAssessment.Name = "cboAssessment"
        '
        'lblAssessment
        '
        Me.lblAssessment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblAssessment, "lblAssessment")
        Me.lblAssessment.ForeColor = System.Drawing.Color.Black
        Me.lblAssessment.Name = "lblAssessment"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Name = "Label1"
        '
        'lblTerm
        '
        Me.lblTerm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblTerm, "lblTerm")
        Me.lblTerm.ForeColor = System.Drawing.Color.Black
        Me.lblTerm.Name = "lblTerm"
        '
        'cboContext
        '
        Me.cboContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContext.FormattingEnabled = True
        resources.ApplyResources(Me.cboContext, "cboContext")
        Me.cboContext.Name = "cboContext"
        '
        'lblContext
        '
        Me.lblContext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblContext, "lblContext")
        Me.lblContext.ForeColor = System.Drawing.Color.Black
        Me.lblContext.Name = "lblContext"
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.lblHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblHeader.Name = "lblHeader"
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.Name = "btnNext"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.Name = "btnBack"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnNext)
        Me.Panel1.Controls.Add(Me.btnBack)
        Me.Panel1.Controls.Add(Me.btnCancel)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'lblWarning
        '
        Me.lblWarning.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblWarning, "lblWarning")
        Me.lblWarning.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning.Name = "lblWarning"
        '
        'TpOrangePanel1
        '
        resources.ApplyResources(Me.TpOrangePanel1, "TpOrangePanel1")
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        '
        'frmZalveFen
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZalveFen"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        Me.pnlContext.ResumeLayout(False)
        Me.pnlAssessment.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgSession As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlContext As System.Windows.Forms.Panel
    Friend WithEvents lblContext As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents lblTerm As System.Windows.Forms.Label
    Friend WithEvents cboContext As System.Windows.Forms.ComboBox
    Friend WithEvents pnlAssessment As System.Windows.Forms.Panel
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents lblAssessment As System.Windows.Forms.Label
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents cboSession As System.Windows.Forms.ComboBox
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
End Class
End Namespace
