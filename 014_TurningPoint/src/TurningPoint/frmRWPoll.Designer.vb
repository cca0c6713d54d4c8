Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRWPoll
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRWPoll))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.tmrUpdateSignalStrength = New System.Windows.Forms.Timer(Me.components)
        Me.toolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.pnlLogin = New System.Windows.Forms.Panel()
        Me.gbReservedSession = New System.Windows.Forms.GroupBox()
        Me.txtEventCode = New System.Windows.Forms.TextBox()
        Me.lblOptional = New System.Windows.Forms.Label()
        Me.lblEventCode = New System.Windows.Forms.Label()
        Me.gbOptions = New System.Windows.Forms.GroupBox()
        Me.optForceLogin = New System.Windows.Forms.RadioButton()
        Me.lblRequireLoginDesc = New System.Windows.Forms.Label()
        Me.lblGuestDesc = New System.Windows.Forms.Label()
        Me.optAllowGuests = New System.Windows.Forms.RadioButton()
        Me.lblError = New System.Windows.Forms.Label()
        Me.gbLogin = New System.Windows.Forms.GroupBox()
        Me.chkProxy = New System.Windows.Forms.CheckBox()
        Me.btnProxy = New System.Windows.Forms.Button()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.chkRememberMe = New System.Windows.Forms.CheckBox()
        Me.lblURLData = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.btnChangeURL = New System.Windows.Forms.Button()
        Me.pnlWelcome = New System.Windows.Forms.Panel()
        Me.btnLogout = New System.Windows.Forms.Button()
        Me.lblSessionID = New System.Windows.Forms.Label()
        Me.lblSessionIDData = New System.Windows.Forms.Label()
        Me.gbSessionData = New System.Windows.Forms.GroupBox()
        Me.lblBasicMode = New System.Windows.Forms.Label()
        Me.lblBasicModeData = New System.Windows.Forms.Label()
        Me.lblErrorRate = New System.Windows.Forms.Label()
        Me.ssRWSite = New TurningPoint.SignalStrength()
        Me.lblAvgRespTime = New System.Windows.Forms.Label()
        Me.lblErrorRateData = New System.Windows.Forms.Label()
        Me.lblCurConnectData = New System.Windows.Forms.Label()
        Me.lblCurConnect = New System.Windows.Forms.Label()
        Me.lblAvgRespTimeData = New System.Windows.Forms.Label()
        Me.btnGenerateID = New System.Windows.Forms.Button()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.pnlAgreement = New System.Windows.Forms.Panel()
        Me.btnTerms = New System.Windows.Forms.Button()
        Me.btnPrivacy = New System.Windows.Forms.Button()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnDecline = New System.Windows.Forms.Button()
        Me.chkAgree = New System.Windows.Forms.CheckBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.pnlBottom.SuspendLayout()
        Me.TpOrangePanel1.SuspendLayout()
        Me.pnlLogin.SuspendLayout()
        Me.gbReservedSession.SuspendLayout()
        Me.gbOptions.SuspendLayout()
        Me.gbLogin.SuspendLayout()
        Me.pnlWelcome.SuspendLayout()
        Me.gbSessionData.SuspendLayout()
        Me.pnlAgreement.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Controls.Add(Me.btnLogin)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 409)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(494, 39)
        Me.pnlBottom.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(363, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 24)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "tpClose"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnLogin
        '
        Me.btnLogin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogin.BackColor = System.Drawing.SystemColors.Control
        Me.btnLogin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLogin.Location = New System.Drawing.Point(263, 4)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(95, 25)
        Me.btnLogin.TabIndex = 2
        Me.btnLogin.Text = "tpLogin"
        Me.btnLogin.UseVisualStyleBackColor = False
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitle.Location = New System.Drawing.Point(35, 22)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(392, 24)
        Me.lblTitle.TabIndex = 38
        Me.lblTitle.Text = "ResponseWare Web"
        '
        'tmrUpdateSignalStrength
        '
        Me.tmrUpdateSignalStrength.Enabled = True
        Me.tmrUpdateSignalStrength.Interval = 1000
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Controls.Add(Me.pnlLogin)
        Me.TpOrangePanel1.Controls.Add(Me.pnlWelcome)
        Me.TpOrangePanel1.Controls.Add(Me.pnlAgreement)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(494, 409)
        Me.TpOrangePanel1.TabIndex = 72
        '
        'pnlLogin
        '
        Me.pnlLogin.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLogin.BackColor = System.Drawing.Color.White
        Me.pnlLogin.Controls.Add(Me.gbReservedSession)
        Me.pnlLogin.Controls.Add(Me.gbOptions)
        Me.pnlLogin.Controls.Add(Me.gbLogin)
        Me.pnlLogin.Location = New System.Drawing.Point(18, 49)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(460, 347)
        Me.pnlLogin.TabIndex = 0
        '
        'gbReservedSession
        '
        Me.gbReservedSession.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbReservedSession.Controls.Add(Me.txtEventCode)
        Me.gbReservedSession.Controls.Add(Me.lblOptional)
        Me.gbReservedSession.Controls.Add(Me.lblEventCode)
        Me.gbReservedSession.Location = New System.Drawing.Point(14, 290)
        Me.gbReservedSession.Name = "gbReservedSession"
        Me.gbReservedSession.Size = New System.Drawing.Size(427, 50)
        Me.gbReservedSession.TabIndex = 2
        Me.gbReservedSession.TabStop = False
        Me.gbReservedSession.Text = "tpReserved Session ID"
        '
        'txtEventCode
        '
        Me.txtEventCode.Location = New System.Drawing.Point(119, 18)
        Me.txtEventCode.Name = "txtEventCode"
        Me.txtEventCode.Size = New System.Drawing.Size(101, 20)
        Me.txtEventCode.TabIndex = 1
        '
        'lblOptional
        '
        Me.lblOptional.Location = New System.Drawing.Point(233, 21)
        Me.lblOptional.Name = "lblOptional"
        Me.lblOptional.Size = New System.Drawing.Size(84, 17)
        Me.lblOptional.TabIndex = 50
        Me.lblOptional.Text = "tpOptional"
        Me.lblOptional.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEventCode
        '
        Me.lblEventCode.Location = New System.Drawing.Point(14, 21)
        Me.lblEventCode.Name = "lblEventCode"
        Me.lblEventCode.Size = New System.Drawing.Size(99, 19)
        Me.lblEventCode.TabIndex = 39
        Me.lblEventCode.Text = "tpEnter Event Code:"
        Me.lblEventCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbOptions
        '
        Me.gbOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbOptions.Controls.Add(Me.optForceLogin)
        Me.gbOptions.Controls.Add(Me.lblRequireLoginDesc)
        Me.gbOptions.Controls.Add(Me.lblGuestDesc)
        Me.gbOptions.Controls.Add(Me.optAllowGuests)
        Me.gbOptions.Controls.Add(Me.lblError)
        Me.gbOptions.Location = New System.Drawing.Point(14, 152)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(427, 131)
        Me.gbOptions.TabIndex = 1
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "tpOptions"
        '
        'optForceLogin
        '
        Me.optForceLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optForceLogin.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.optForceLogin.Location = New System.Drawing.Point(4, 77)
        Me.optForceLogin.Name = "optForceLogin"
        Me.optForceLogin.Size = New System.Drawing.Size(417, 18)
        Me.optForceLogin.TabIndex = 54
        Me.optForceLogin.Text = "Require Login"
        Me.optForceLogin.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.optForceLogin.UseVisualStyleBackColor = True
        '
        'lblRequireLoginDesc
        '
        Me.lblRequireLoginDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRequireLoginDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRequireLoginDesc.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRequireLoginDesc.Location = New System.Drawing.Point(32, 97)
        Me.lblRequireLoginDesc.Name = "lblRequireLoginDesc"
        Me.lblRequireLoginDesc.Size = New System.Drawing.Size(361, 29)
        Me.lblRequireLoginDesc.TabIndex = 56
        Me.lblRequireLoginDesc.Text = "(Participants must log in to participate in your session.)"
        '
        'lblGuestDesc
        '
        Me.lblGuestDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGuestDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGuestDesc.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblGuestDesc.Location = New System.Drawing.Point(32, 48)
        Me.lblGuestDesc.Name = "lblGuestDesc"
        Me.lblGuestDesc.Size = New System.Drawing.Size(361, 29)
        Me.lblGuestDesc.TabIndex = 46
        Me.lblGuestDesc.Text = "(Participants can attend your session without logging in.)"
        '
        'optAllowGuests
        '
        Me.optAllowGuests.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optAllowGuests.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.optAllowGuests.Location = New System.Drawing.Point(4, 29)
        Me.optAllowGuests.Name = "optAllowGuests"
        Me.optAllowGuests.Size = New System.Drawing.Size(417, 16)
        Me.optAllowGuests.TabIndex = 55
        Me.optAllowGuests.Text = "Allow Guests"
        Me.optAllowGuests.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.optAllowGuests.UseVisualStyleBackColor = True
        '
        'lblError
        '
        Me.lblError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(15, 12)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(397, 13)
        Me.lblError.TabIndex = 49
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbLogin
        '
        Me.gbLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbLogin.Controls.Add(Me.chkProxy)
        Me.gbLogin.Controls.Add(Me.btnProxy)
        Me.gbLogin.Controls.Add(Me.txtPassword)
        Me.gbLogin.Controls.Add(Me.chkRememberMe)
        Me.gbLogin.Controls.Add(Me.lblURLData)
        Me.gbLogin.Controls.Add(Me.txtURL)
        Me.gbLogin.Controls.Add(Me.lblUserName)
        Me.gbLogin.Controls.Add(Me.lblURL)
        Me.gbLogin.Controls.Add(Me.lblPassword)
        Me.gbLogin.Controls.Add(Me.txtUserName)
        Me.gbLogin.Controls.Add(Me.btnChangeURL)
        Me.gbLogin.Location = New System.Drawing.Point(14, 4)
        Me.gbLogin.Name = "gbLogin"
        Me.gbLogin.Size = New System.Drawing.Size(427, 142)
        Me.gbLogin.TabIndex = 0
        Me.gbLogin.TabStop = False
        Me.gbLogin.Text = "tpLogin"
        '
        'chkProxy
        '
        Me.chkProxy.Location = New System.Drawing.Point(17, 108)
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.Size = New System.Drawing.Size(270, 30)
        Me.chkProxy.TabIndex = 56
        Me.chkProxy.Text = "I connect to the internet through a proxy server"
        Me.chkProxy.UseVisualStyleBackColor = True
        '
        'btnProxy
        '
        Me.btnProxy.Enabled = False
        Me.btnProxy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnProxy.Location = New System.Drawing.Point(293, 110)
        Me.btnProxy.Name = "btnProxy"
        Me.btnProxy.Size = New System.Drawing.Size(82, 24)
        Me.btnProxy.TabIndex = 57
        Me.btnProxy.Text = "Settings"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(120, 70)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(289, 20)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'chkRememberMe
        '
        Me.chkRememberMe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRememberMe.Location = New System.Drawing.Point(127, 91)
        Me.chkRememberMe.Name = "chkRememberMe"
        Me.chkRememberMe.Size = New System.Drawing.Size(289, 16)
        Me.chkRememberMe.TabIndex = 1
        Me.chkRememberMe.Text = "tpRemember Me"
        Me.chkRememberMe.UseVisualStyleBackColor = True
        '
        'lblURLData
        '
        Me.lblURLData.Location = New System.Drawing.Point(14, 14)
        Me.lblURLData.Name = "lblURLData"
        Me.lblURLData.Size = New System.Drawing.Size(100, 23)
        Me.lblURLData.TabIndex = 39
        Me.lblURLData.Text = "tpURL:"
        Me.lblURLData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtURL
        '
        Me.txtURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtURL.Location = New System.Drawing.Point(120, 16)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(194, 20)
        Me.txtURL.TabIndex = 0
        Me.txtURL.Visible = False
        '
        'lblUserName
        '
        Me.lblUserName.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblUserName.Location = New System.Drawing.Point(13, 40)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(100, 23)
        Me.lblUserName.TabIndex = 40
        Me.lblUserName.Text = "tpUserName:"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblURL
        '
        Me.lblURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblURL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblURL.Location = New System.Drawing.Point(121, 18)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(193, 20)
        Me.lblURL.TabIndex = 45
        Me.lblURL.Text = "http://www.responsepoll.example"
        Me.lblURL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPassword
        '
        Me.lblPassword.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPassword.Location = New System.Drawing.Point(13, 68)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(100, 23)
        Me.lblPassword.TabIndex = 41
        Me.lblPassword.Text = "tpPassword:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUserName
        '
        Me.txtUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserName.Location = New System.Drawing.Point(119, 42)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(289, 20)
        Me.txtUserName.TabIndex = 2
        '
        'btnChangeURL
        '
        Me.btnChangeURL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeURL.BackColor = System.Drawing.SystemColors.Control
        Me.btnChangeURL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeURL.Location = New System.Drawing.Point(320, 14)
        Me.btnChangeURL.Name = "btnChangeURL"
        Me.btnChangeURL.Size = New System.Drawing.Size(92, 23)
        Me.btnChangeURL.TabIndex = 1
        Me.btnChangeURL.Text = "tpChange"
        Me.btnChangeURL.UseVisualStyleBackColor = False
        '
        'pnlWelcome
        '
        Me.pnlWelcome.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWelcome.BackColor = System.Drawing.Color.White
        Me.pnlWelcome.Controls.Add(Me.btnLogout)
        Me.pnlWelcome.Controls.Add(Me.lblSessionID)
        Me.pnlWelcome.Controls.Add(Me.lblSessionIDData)
        Me.pnlWelcome.Controls.Add(Me.gbSessionData)
        Me.pnlWelcome.Controls.Add(Me.btnGenerateID)
        Me.pnlWelcome.Controls.Add(Me.lblName)
        Me.pnlWelcome.Controls.Add(Me.lblWelcome)
        Me.pnlWelcome.Location = New System.Drawing.Point(18, 49)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.Size = New System.Drawing.Size(460, 347)
        Me.pnlWelcome.TabIndex = 2
        '
        'btnLogout
        '
        Me.btnLogout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogout.BackColor = System.Drawing.SystemColors.Control
        Me.btnLogout.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLogout.Location = New System.Drawing.Point(350, 52)
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Size = New System.Drawing.Size(105, 35)
        Me.btnLogout.TabIndex = 4
        Me.btnLogout.Text = "tpLogout"
        Me.btnLogout.UseVisualStyleBackColor = False
        '
        'lblSessionID
        '
        Me.lblSessionID.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSessionID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblSessionID.Location = New System.Drawing.Point(174, 17)
        Me.lblSessionID.Name = "lblSessionID"
        Me.lblSessionID.Size = New System.Drawing.Size(129, 21)
        Me.lblSessionID.TabIndex = 5
        Me.lblSessionID.Text = "tp00FF00"
        Me.lblSessionID.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSessionIDData
        '
        Me.lblSessionIDData.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSessionIDData.Location = New System.Drawing.Point(3, 17)
        Me.lblSessionIDData.Name = "lblSessionIDData"
        Me.lblSessionIDData.Size = New System.Drawing.Size(165, 22)
        Me.lblSessionIDData.TabIndex = 2
        Me.lblSessionIDData.Text = "tpSession ID:"
        Me.lblSessionIDData.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'gbSessionData
        '
        Me.gbSessionData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSessionData.Controls.Add(Me.lblBasicMode)
        Me.gbSessionData.Controls.Add(Me.lblBasicModeData)
        Me.gbSessionData.Controls.Add(Me.lblErrorRate)
        Me.gbSessionData.Controls.Add(Me.ssRWSite)
        Me.gbSessionData.Controls.Add(Me.lblAvgRespTime)
        Me.gbSessionData.Controls.Add(Me.lblErrorRateData)
        Me.gbSessionData.Controls.Add(Me.lblCurConnectData)
        Me.gbSessionData.Controls.Add(Me.lblCurConnect)
        Me.gbSessionData.Controls.Add(Me.lblAvgRespTimeData)
        Me.gbSessionData.Location = New System.Drawing.Point(8, 127)
        Me.gbSessionData.Name = "gbSessionData"
        Me.gbSessionData.Size = New System.Drawing.Size(442, 153)
        Me.gbSessionData.TabIndex = 0
        Me.gbSessionData.TabStop = False
        '
        'lblBasicMode
        '
        Me.lblBasicMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBasicMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblBasicMode.Location = New System.Drawing.Point(165, 30)
        Me.lblBasicMode.Name = "lblBasicMode"
        Me.lblBasicMode.Size = New System.Drawing.Size(114, 23)
        Me.lblBasicMode.TabIndex = 14
        Me.lblBasicMode.Text = "tpTrue False:"
        Me.lblBasicMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBasicModeData
        '
        Me.lblBasicModeData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBasicModeData.Location = New System.Drawing.Point(13, 30)
        Me.lblBasicModeData.Name = "lblBasicModeData"
        Me.lblBasicModeData.Size = New System.Drawing.Size(147, 23)
        Me.lblBasicModeData.TabIndex = 13
        Me.lblBasicModeData.Text = "tpBasic Mode Enabled:"
        Me.lblBasicModeData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblErrorRate
        '
        Me.lblErrorRate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrorRate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblErrorRate.Location = New System.Drawing.Point(165, 104)
        Me.lblErrorRate.Name = "lblErrorRate"
        Me.lblErrorRate.Size = New System.Drawing.Size(114, 23)
        Me.lblErrorRate.TabIndex = 12
        Me.lblErrorRate.Text = "tpErrorRate:"
        Me.lblErrorRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ssRWSite
        '
        Me.ssRWSite.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ssRWSite.BackColor = System.Drawing.Color.White
        Me.ssRWSite.Location = New System.Drawing.Point(285, 25)
        Me.ssRWSite.Name = "ssRWSite"
        Me.ssRWSite.Size = New System.Drawing.Size(151, 112)
        Me.ssRWSite.TabIndex = 8
        Me.ssRWSite.TestSignal = CType(0, Double)
        '
        'lblAvgRespTime
        '
        Me.lblAvgRespTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAvgRespTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblAvgRespTime.Location = New System.Drawing.Point(165, 83)
        Me.lblAvgRespTime.Name = "lblAvgRespTime"
        Me.lblAvgRespTime.Size = New System.Drawing.Size(114, 23)
        Me.lblAvgRespTime.TabIndex = 10
        Me.lblAvgRespTime.Text = "tpAverage Response Time:"
        Me.lblAvgRespTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblErrorRateData
        '
        Me.lblErrorRateData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrorRateData.Location = New System.Drawing.Point(13, 104)
        Me.lblErrorRateData.Name = "lblErrorRateData"
        Me.lblErrorRateData.Size = New System.Drawing.Size(147, 23)
        Me.lblErrorRateData.TabIndex = 11
        Me.lblErrorRateData.Text = "tpError Rate:"
        Me.lblErrorRateData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCurConnectData
        '
        Me.lblCurConnectData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurConnectData.Location = New System.Drawing.Point(13, 55)
        Me.lblCurConnectData.Name = "lblCurConnectData"
        Me.lblCurConnectData.Size = New System.Drawing.Size(147, 23)
        Me.lblCurConnectData.TabIndex = 3
        Me.lblCurConnectData.Text = "tpCurrent Connections:"
        Me.lblCurConnectData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCurConnect
        '
        Me.lblCurConnect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurConnect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCurConnect.Location = New System.Drawing.Point(165, 55)
        Me.lblCurConnect.Name = "lblCurConnect"
        Me.lblCurConnect.Size = New System.Drawing.Size(105, 23)
        Me.lblCurConnect.TabIndex = 6
        Me.lblCurConnect.Text = "tpCurrent Connections:"
        Me.lblCurConnect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAvgRespTimeData
        '
        Me.lblAvgRespTimeData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAvgRespTimeData.Location = New System.Drawing.Point(13, 78)
        Me.lblAvgRespTimeData.Name = "lblAvgRespTimeData"
        Me.lblAvgRespTimeData.Size = New System.Drawing.Size(147, 23)
        Me.lblAvgRespTimeData.TabIndex = 9
        Me.lblAvgRespTimeData.Text = "tpAvg. Response Time:"
        Me.lblAvgRespTimeData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnGenerateID
        '
        Me.btnGenerateID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenerateID.BackColor = System.Drawing.SystemColors.Control
        Me.btnGenerateID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGenerateID.Location = New System.Drawing.Point(350, 11)
        Me.btnGenerateID.Name = "btnGenerateID"
        Me.btnGenerateID.Size = New System.Drawing.Size(105, 35)
        Me.btnGenerateID.TabIndex = 7
        Me.btnGenerateID.Text = "tpGenerate"
        Me.btnGenerateID.UseVisualStyleBackColor = False
        '
        'lblName
        '
        Me.lblName.AutoEllipsis = True
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblName.Location = New System.Drawing.Point(174, 57)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(129, 23)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "tpName"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWelcome
        '
        Me.lblWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(3, 57)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(165, 23)
        Me.lblWelcome.TabIndex = 5
        Me.lblWelcome.Text = "tpWelcome"
        Me.lblWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlAgreement
        '
        Me.pnlAgreement.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAgreement.Controls.Add(Me.btnTerms)
        Me.pnlAgreement.Controls.Add(Me.btnPrivacy)
        Me.pnlAgreement.Controls.Add(Me.btnAccept)
        Me.pnlAgreement.Controls.Add(Me.btnDecline)
        Me.pnlAgreement.Controls.Add(Me.chkAgree)
        Me.pnlAgreement.Controls.Add(Me.lblDescription)
        Me.pnlAgreement.Location = New System.Drawing.Point(18, 49)
        Me.pnlAgreement.Name = "pnlAgreement"
        Me.pnlAgreement.Size = New System.Drawing.Size(460, 347)
        Me.pnlAgreement.TabIndex = 1
        Me.pnlAgreement.Visible = False
        '
        'btnTerms
        '
        Me.btnTerms.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnTerms.Location = New System.Drawing.Point(114, 140)
        Me.btnTerms.Name = "btnTerms"
        Me.btnTerms.Size = New System.Drawing.Size(225, 23)
        Me.btnTerms.TabIndex = 15
        Me.btnTerms.Text = "View Terms of Use Statement..."
        Me.btnTerms.UseVisualStyleBackColor = True
        '
        'btnPrivacy
        '
        Me.btnPrivacy.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPrivacy.Location = New System.Drawing.Point(114, 100)
        Me.btnPrivacy.Name = "btnPrivacy"
        Me.btnPrivacy.Size = New System.Drawing.Size(225, 23)
        Me.btnPrivacy.TabIndex = 14
        Me.btnPrivacy.Text = "View Privacy Statement..."
        Me.btnPrivacy.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Enabled = False
        Me.btnAccept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAccept.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAccept.Location = New System.Drawing.Point(345, 316)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(85, 23)
        Me.btnAccept.TabIndex = 11
        Me.btnAccept.Text = "Accept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnDecline
        '
        Me.btnDecline.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDecline.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDecline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDecline.Location = New System.Drawing.Point(236, 316)
        Me.btnDecline.Name = "btnDecline"
        Me.btnDecline.Size = New System.Drawing.Size(90, 23)
        Me.btnDecline.TabIndex = 12
        Me.btnDecline.Text = "Decline"
        Me.btnDecline.UseVisualStyleBackColor = True
        '
        'chkAgree
        '
        Me.chkAgree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAgree.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAgree.Location = New System.Drawing.Point(24, 275)
        Me.chkAgree.Name = "chkAgree"
        Me.chkAgree.Size = New System.Drawing.Size(425, 38)
        Me.chkAgree.TabIndex = 13
        Me.chkAgree.Text = "I have read both the Privacy Statement and the Terms of Use Agreement"
        Me.chkAgree.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(20, 20)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(418, 62)
        Me.lblDescription.TabIndex = 8
        Me.lblDescription.Text = "The Next Generation in Response Technology. ResponseWare - our revolutionary new " & _
            "response system for mobile devices and more."
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmRWPoll
        '
        Me.AcceptButton = Me.btnLogin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(494, 448)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRWPoll"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TurningPoint - ResponseWare Web"
        Me.pnlBottom.ResumeLayout(False)
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.pnlLogin.ResumeLayout(False)
        Me.gbReservedSession.ResumeLayout(False)
        Me.gbReservedSession.PerformLayout()
        Me.gbOptions.ResumeLayout(False)
        Me.gbLogin.ResumeLayout(False)
        Me.gbLogin.PerformLayout()
        Me.pnlWelcome.ResumeLayout(False)
        Me.gbSessionData.ResumeLayout(False)
        Me.pnlAgreement.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents pnlWelcome As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblURLData As System.Windows.Forms.Label
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents btnChangeURL As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents btnLogout As System.Windows.Forms.Button
    Friend WithEvents lblCurConnectData As System.Windows.Forms.Label
    Friend WithEvents lblSessionIDData As System.Windows.Forms.Label
    Friend WithEvents lblCurConnect As System.Windows.Forms.Label
    Friend WithEvents lblSessionID As System.Windows.Forms.Label
    Friend WithEvents btnGenerateID As System.Windows.Forms.Button
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents chkRememberMe As System.Windows.Forms.CheckBox
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents ssRWSite As TurningPoint.SignalStrength
    Friend WithEvents tmrUpdateSignalStrength As System.Windows.Forms.Timer
    Friend WithEvents lblErrorRate As System.Windows.Forms.Label
    Friend WithEvents lblErrorRateData As System.Windows.Forms.Label
    Friend WithEvents lblAvgRespTime As System.Windows.Forms.Label
    Friend WithEvents lblAvgRespTimeData As System.Windows.Forms.Label
    Friend WithEvents gbSessionData As System.Windows.Forms.GroupBox
    Friend WithEvents txtEventCode As System.Windows.Forms.TextBox
    Friend WithEvents lblEventCode As System.Windows.Forms.Label
    Friend WithEvents lblOptional As System.Windows.Forms.Label
    Friend WithEvents toolTips As System.Windows.Forms.ToolTip
    Friend WithEvents pnlAgreement As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnDecline As System.Windows.Forms.Button
    Friend WithEvents chkAgree As System.Windows.Forms.CheckBox
    Friend WithEvents btnTerms As System.Windows.Forms.Button
    Friend WithEvents btnPrivacy As System.Windows.Forms.Button
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents gbLogin As System.Windows.Forms.GroupBox
    Friend WithEvents lblBasicMode As System.Windows.Forms.Label
    Friend WithEvents lblBasicModeData As System.Windows.Forms.Label
    Friend WithEvents optAllowGuests As System.Windows.Forms.RadioButton
    Friend WithEvents optForceLogin As System.Windows.Forms.RadioButton
    Friend WithEvents gbReservedSession As System.Windows.Forms.GroupBox
    Friend WithEvents lblRequireLoginDesc As System.Windows.Forms.Label
    Friend WithEvents lblGuestDesc As System.Windows.Forms.Label
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents btnProxy As System.Windows.Forms.Button
End Class
End Namespace
