Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColors
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblPalette40 As System.Windows.Forms.Label
    Friend WithEvents lblPalette35 As System.Windows.Forms.Label
    Friend WithEvents lblPalette36 As System.Windows.Forms.Label
    Friend WithEvents lblPalette37 As System.Windows.Forms.Label
    Friend WithEvents lblPalette38 As System.Windows.Forms.Label
    Friend WithEvents lblPalette34 As System.Windows.Forms.Label
    Friend WithEvents lblPalette39 As System.Windows.Forms.Label
    Friend WithEvents lblPalette32 As System.Windows.Forms.Label
    Friend WithEvents lblPalette27 As System.Windows.Forms.Label
    Friend WithEvents lblPalette28 As System.Windows.Forms.Label
    Friend WithEvents lblPalette29 As System.Windows.Forms.Label
    Friend WithEvents lblPalette30 As System.Windows.Forms.Label
    Friend WithEvents lblPalette26 As System.Windows.Forms.Label
    Friend WithEvents lblPalette31 As System.Windows.Forms.Label
    Friend WithEvents lblPalette24 As System.Windows.Forms.Label
    Friend WithEvents lblPalette19 As System.Windows.Forms.Label
    Friend WithEvents lblPalette20 As System.Windows.Forms.Label
    Friend WithEvents lblPalette21 As System.Windows.Forms.Label
    Friend WithEvents lblPalette22 As System.Windows.Forms.Label
    Friend WithEvents lblPalette18 As System.Windows.Forms.Label
    Friend WithEvents lblPalette23 As System.Windows.Forms.Label
    Friend WithEvents lblPalette16 As System.Windows.Forms.Label
    Friend WithEvents lblPalette11 As System.Windows.Forms.Label
    Friend WithEvents lblPalette12 As System.Windows.Forms.Label
    Friend WithEvents lblPalette13 As System.Windows.Forms.Label
    Friend WithEvents lblPalette14 As System.Windows.Forms.Label
    Friend WithEvents lblPalette10 As System.Windows.Forms.Label
    Friend WithEvents lblPalette15 As System.Windows.Forms.Label
    Friend WithEvents lblPalette33 As System.Windows.Forms.Label
    Friend WithEvents lblPalette25 As System.Windows.Forms.Label
    Friend WithEvents lblPalette17 As System.Windows.Forms.Label
    Friend WithEvents lblPalette9 As System.Windows.Forms.Label
    Friend WithEvents lblPalette8 As System.Windows.Forms.Label
    Friend WithEvents lblPalette3 As System.Windows.Forms.Label
    Friend WithEvents lblPalette1 As System.Windows.Forms.Label
    Friend WithEvents lblPalette4 As System.Windows.Forms.Label
    Friend WithEvents lblPalette5 As System.Windows.Forms.Label
    Friend WithEvents lblPalette6 As System.Windows.Forms.Label
    Friend WithEvents lblPalette2 As System.Windows.Forms.Label
    Friend WithEvents lblPalette7 As System.Windows.Forms.Label
    Friend WithEvents lblPalette48 As System.Windows.Forms.Label
    Friend WithEvents lblPalette43 As System.Windows.Forms.Label
    Friend WithEvents lblPalette44 As System.Windows.Forms.Label
    Friend WithEvents lblPalette45 As System.Windows.Forms.Label
    Friend WithEvents lblPalette46 As System.Windows.Forms.Label
    Friend WithEvents lblPalette42 As System.Windows.Forms.Label
    Friend WithEvents lblPalette47 As System.Windows.Forms.Label
    Friend WithEvents lblPalette41 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPalette40 = New System.Windows.Forms.Label
        Me.lblPalette35 = New System.Windows.Forms.Label
        Me.lblPalette36 = New System.Windows.Forms.Label
        Me.lblPalette37 = New System.Windows.Forms.Label
        Me.lblPalette38 = New System.Windows.Forms.Label
        Me.lblPalette34 = New System.Windows.Forms.Label
        Me.lblPalette39 = New System.Windows.Forms.Label
        Me.lblPalette32 = New System.Windows.Forms.Label
        Me.lblPalette27 = New System.Windows.Forms.Label
        Me.lblPalette28 = New System.Windows.Forms.Label
        Me.lblPalette29 = New System.Windows.Forms.Label
        Me.lblPalette30 = New System.Windows.Forms.Label
        Me.lblPalette26 = New System.Windows.Forms.Label
        Me.lblPalette31 = New System.Windows.Forms.Label
        Me.lblPalette24 = New System.Windows.Forms.Label
        Me.lblPalette19 = New System.Windows.Forms.Label
        Me.lblPalette20 = New System.Windows.Forms.Label
        Me.lblPalette21 = New System.Windows.Forms.Label
        Me.lblPalette22 = New System.Windows.Forms.Label
        Me.lblPalette18 = New System.Windows.Forms.Label
        Me.lblPalette23 = New System.Windows.Forms.Label
        Me.lblPalette16 = New System.Windows.Forms.Label
        Me.lblPalette11 = New System.Windows.Forms.Label
        Me.lblPalette12 = New System.Windows.Forms.Label
        Me.lblPalette13 = New System.Windows.Forms.Label
        Me.lblPalette14 = New System.Windows.Forms.Label
        Me.lblPalette10 = New System.Windows.Forms.Label
        Me.lblPalette15 = New System.Windows.Forms.Label
        Me.lblPalette33 = New System.Windows.Forms.Label
        Me.lblPalette25 = New System.Windows.Forms.Label
        Me.lblPalette17 = New System.Windows.Forms.Label
        Me.lblPalette9 = New System.Windows.Forms.Label
        Me.lblPalette8 = New System.Windows.Forms.Label
        Me.lblPalette3 = New System.Windows.Forms.Label
        Me.lblPalette1 = New System.Windows.Forms.Label
        Me.lblPalette4 = New System.Windows.Forms.Label
        Me.lblPalette5 = New System.Windows.Forms.Label
        Me.lblPalette6 = New System.Windows.Forms.Label
        Me.lblPalette2 = New System.Windows.Forms.Label
        Me.lblPalette7 = New System.Windows.Forms.Label
        Me.lblPalette48 = New System.Windows.Forms.Label
        Me.lblPalette43 = New System.Windows.Forms.Label
        Me.lblPalette44 = New System.Windows.Forms.Label
        Me.lblPalette45 = New System.Windows.Forms.Label
        Me.lblPalette46 = New System.Windows.Forms.Label
        Me.lblPalette42 = New System.Windows.Forms.Label
        Me.lblPalette47 = New System.Windows.Forms.Label
        Me.lblPalette41 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblPalette40
        '
        Me.lblPalette40.BackColor = System.Drawing.Color.White
        Me.lblPalette40.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette40.Location = New System.Drawing.Point(173, 100)
        Me.lblPalette40.Name = "lblPalette40"
        Me.lblPalette40.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette40.TabIndex = 219
        Me.lblPalette40.Tag = "2"
        '
        'lblPalette35
        '
        Me.lblPalette35.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(153, Byte))
        Me.lblPalette35.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette35.Location = New System.Drawing.Point(53, 100)
        Me.lblPalette35.Name = "lblPalette35"
        Me.lblPalette35.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette35.TabIndex = 214
        Me.lblPalette35.Tag = "36"
        '
        'lblPalette36
        '
        Me.lblPalette36.BackColor = System.Drawing.Color.FromArgb(CType(204, Byte), CType(255, Byte), CType(204, Byte))
        Me.lblPalette36.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette36.Location = New System.Drawing.Point(77, 100)
        Me.lblPalette36.Name = "lblPalette36"
        Me.lblPalette36.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette36.TabIndex = 215
        Me.lblPalette36.Tag = "35"
        '
        'lblPalette37
        '
        Me.lblPalette37.BackColor = System.Drawing.Color.FromArgb(CType(204, Byte), CType(255, Byte), CType(255, Byte))
        Me.lblPalette37.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette37.Location = New System.Drawing.Point(101, 100)
        Me.lblPalette37.Name = "lblPalette37"
        Me.lblPalette37.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette37.TabIndex = 216
        Me.lblPalette37.Tag = "34"
        '
        'lblPalette38
        '
        Me.lblPalette38.BackColor = System.Drawing.Color.FromArgb(CType(153, Byte), CType(204, Byte), CType(255, Byte))
        Me.lblPalette38.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette38.Location = New System.Drawing.Point(125, 100)
        Me.lblPalette38.Name = "lblPalette38"
        Me.lblPalette38.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette38.TabIndex = 217
        Me.lblPalette38.Tag = "37"
        '
        'lblPalette34
        '
        Me.lblPalette34.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(204, Byte), CType(153, Byte))
        Me.lblPalette34.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette34.Location = New System.Drawing.Point(29, 100)
        Me.lblPalette34.Name = "lblPalette34"
        Me.lblPalette34.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette34.TabIndex = 213
        Me.lblPalette34.Tag = "40"
        '
        'lblPalette39
        '
        Me.lblPalette39.BackColor = System.Drawing.Color.FromArgb(CType(204, Byte), CType(153, Byte), CType(255, Byte))
        Me.lblPalette39.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette39.Location = New System.Drawing.Point(149, 100)
        Me.lblPalette39.Name = "lblPalette39"
        Me.lblPalette39.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette39.TabIndex = 218
        Me.lblPalette39.Tag = "39"
        '
        'lblPalette32
        '
        Me.lblPalette32.BackColor = System.Drawing.Color.Silver
        Me.lblPalette32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette32.Location = New System.Drawing.Point(173, 76)
        Me.lblPalette32.Name = "lblPalette32"
        Me.lblPalette32.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette32.TabIndex = 211
        Me.lblPalette32.Tag = "15"
        '
        'lblPalette27
        '
        Me.lblPalette27.BackColor = System.Drawing.Color.Yellow
        Me.lblPalette27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette27.Location = New System.Drawing.Point(53, 76)
        Me.lblPalette27.Name = "lblPalette27"
        Me.lblPalette27.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette27.TabIndex = 206
        Me.lblPalette27.Tag = "6"
        '
        'lblPalette28
        '
        Me.lblPalette28.BackColor = System.Drawing.Color.Lime
        Me.lblPalette28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette28.Location = New System.Drawing.Point(77, 76)
        Me.lblPalette28.Name = "lblPalette28"
        Me.lblPalette28.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette28.TabIndex = 207
        Me.lblPalette28.Tag = "4"
        '
        'lblPalette29
        '
        Me.lblPalette29.BackColor = System.Drawing.Color.Cyan
        Me.lblPalette29.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette29.Location = New System.Drawing.Point(101, 76)
        Me.lblPalette29.Name = "lblPalette29"
        Me.lblPalette29.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette29.TabIndex = 208
        Me.lblPalette29.Tag = "8"
        '
        'lblPalette30
        '
        Me.lblPalette30.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(204, Byte), CType(255, Byte))
        Me.lblPalette30.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette30.Location = New System.Drawing.Point(125, 76)
        Me.lblPalette30.Name = "lblPalette30"
        Me.lblPalette30.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette30.TabIndex = 209
        Me.lblPalette30.Tag = "33"
        '
        'lblPalette26
        '
        Me.lblPalette26.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(204, Byte), CType(0, Byte))
        Me.lblPalette26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette26.Location = New System.Drawing.Point(29, 76)
        Me.lblPalette26.Name = "lblPalette26"
        Me.lblPalette26.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette26.TabIndex = 205
        Me.lblPalette26.Tag = "44"
        '
        'lblPalette31
        '
        Me.lblPalette31.BackColor = System.Drawing.Color.FromArgb(CType(153, Byte), CType(51, Byte), CType(102, Byte))
        Me.lblPalette31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette31.Location = New System.Drawing.Point(149, 76)
        Me.lblPalette31.Name = "lblPalette31"
        Me.lblPalette31.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette31.TabIndex = 210
        Me.lblPalette31.Tag = "54"
        '
        'lblPalette24
        '
        Me.lblPalette24.BackColor = System.Drawing.Color.FromArgb(CType(150, Byte), CType(150, Byte), CType(150, Byte))
        Me.lblPalette24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette24.Location = New System.Drawing.Point(173, 52)
        Me.lblPalette24.Name = "lblPalette24"
        Me.lblPalette24.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette24.TabIndex = 203
        Me.lblPalette24.Tag = "48"
        '
        'lblPalette19
        '
        Me.lblPalette19.BackColor = System.Drawing.Color.FromArgb(CType(153, Byte), CType(204, Byte), CType(0, Byte))
        Me.lblPalette19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette19.Location = New System.Drawing.Point(53, 52)
        Me.lblPalette19.Name = "lblPalette19"
        Me.lblPalette19.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette19.TabIndex = 198
        Me.lblPalette19.Tag = "43"
        '
        'lblPalette20
        '
        Me.lblPalette20.BackColor = System.Drawing.Color.FromArgb(CType(50, Byte), CType(153, Byte), CType(102, Byte))
        Me.lblPalette20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette20.Location = New System.Drawing.Point(77, 52)
        Me.lblPalette20.Name = "lblPalette20"
        Me.lblPalette20.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette20.TabIndex = 199
        Me.lblPalette20.Tag = "50"
        '
        'lblPalette21
        '
        Me.lblPalette21.BackColor = System.Drawing.Color.FromArgb(CType(51, Byte), CType(204, Byte), CType(204, Byte))
        Me.lblPalette21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette21.Location = New System.Drawing.Point(101, 52)
        Me.lblPalette21.Name = "lblPalette21"
        Me.lblPalette21.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette21.TabIndex = 200
        Me.lblPalette21.Tag = "42"
        '
        'lblPalette22
        '
        Me.lblPalette22.BackColor = System.Drawing.Color.FromArgb(CType(51, Byte), CType(102, Byte), CType(255, Byte))
        Me.lblPalette22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette22.Location = New System.Drawing.Point(125, 52)
        Me.lblPalette22.Name = "lblPalette22"
        Me.lblPalette22.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette22.TabIndex = 201
        Me.lblPalette22.Tag = "41"
        '
        'lblPalette18
        '
        Me.lblPalette18.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(153, Byte), CType(0, Byte))
        Me.lblPalette18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette18.Location = New System.Drawing.Point(29, 52)
        Me.lblPalette18.Name = "lblPalette18"
        Me.lblPalette18.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette18.TabIndex = 197
        Me.lblPalette18.Tag = "45"
        '
        'lblPalette23
        '
        Me.lblPalette23.BackColor = System.Drawing.Color.Purple
        Me.lblPalette23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette23.Location = New System.Drawing.Point(149, 52)
        Me.lblPalette23.Name = "lblPalette23"
        Me.lblPalette23.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette23.TabIndex = 202
        Me.lblPalette23.Tag = "13"
        '
        'lblPalette16
        '
        Me.lblPalette16.BackColor = System.Drawing.Color.Gray
        Me.lblPalette16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette16.Location = New System.Drawing.Point(173, 28)
        Me.lblPalette16.Name = "lblPalette16"
        Me.lblPalette16.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette16.TabIndex = 195
        Me.lblPalette16.Tag = "16"
        '
        'lblPalette11
        '
        Me.lblPalette11.BackColor = System.Drawing.Color.Olive
        Me.lblPalette11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette11.Location = New System.Drawing.Point(53, 28)
        Me.lblPalette11.Name = "lblPalette11"
        Me.lblPalette11.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette11.TabIndex = 190
        Me.lblPalette11.Tag = "12"
        '
        'lblPalette12
        '
        Me.lblPalette12.BackColor = System.Drawing.Color.Green
        Me.lblPalette12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette12.Location = New System.Drawing.Point(77, 28)
        Me.lblPalette12.Name = "lblPalette12"
        Me.lblPalette12.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette12.TabIndex = 191
        Me.lblPalette12.Tag = "10"
        '
        'lblPalette13
        '
        Me.lblPalette13.BackColor = System.Drawing.Color.Teal
        Me.lblPalette13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette13.Location = New System.Drawing.Point(101, 28)
        Me.lblPalette13.Name = "lblPalette13"
        Me.lblPalette13.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette13.TabIndex = 192
        Me.lblPalette13.Tag = "14"
        '
        'lblPalette14
        '
        Me.lblPalette14.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.lblPalette14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette14.Location = New System.Drawing.Point(125, 28)
        Me.lblPalette14.Name = "lblPalette14"
        Me.lblPalette14.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette14.TabIndex = 193
        Me.lblPalette14.Tag = "32"
        '
        'lblPalette10
        '
        Me.lblPalette10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(102, Byte), CType(0, Byte))
        Me.lblPalette10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette10.Location = New System.Drawing.Point(29, 28)
        Me.lblPalette10.Name = "lblPalette10"
        Me.lblPalette10.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette10.TabIndex = 189
        Me.lblPalette10.Tag = "46"
        '
        'lblPalette15
        '
        Me.lblPalette15.BackColor = System.Drawing.Color.FromArgb(CType(102, Byte), CType(102, Byte), CType(153, Byte))
        Me.lblPalette15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette15.Location = New System.Drawing.Point(149, 28)
        Me.lblPalette15.Name = "lblPalette15"
        Me.lblPalette15.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette15.TabIndex = 194
        Me.lblPalette15.Tag = "47"
        '
        'lblPalette33
        '
        Me.lblPalette33.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(153, Byte), CType(204, Byte))
        Me.lblPalette33.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette33.Location = New System.Drawing.Point(5, 100)
        Me.lblPalette33.Name = "lblPalette33"
        Me.lblPalette33.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette33.TabIndex = 212
        Me.lblPalette33.Tag = "38"
        '
        'lblPalette25
        '
        Me.lblPalette25.BackColor = System.Drawing.Color.Fuchsia
        Me.lblPalette25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette25.Location = New System.Drawing.Point(5, 76)
        Me.lblPalette25.Name = "lblPalette25"
        Me.lblPalette25.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette25.TabIndex = 204
        Me.lblPalette25.Tag = "7"
        '
        'lblPalette17
        '
        Me.lblPalette17.BackColor = System.Drawing.Color.Red
        Me.lblPalette17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette17.Location = New System.Drawing.Point(5, 52)
        Me.lblPalette17.Name = "lblPalette17"
        Me.lblPalette17.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette17.TabIndex = 196
        Me.lblPalette17.Tag = "3"
        '
        'lblPalette9
        '
        Me.lblPalette9.BackColor = System.Drawing.Color.Maroon
        Me.lblPalette9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette9.Location = New System.Drawing.Point(5, 28)
        Me.lblPalette9.Name = "lblPalette9"
        Me.lblPalette9.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette9.TabIndex = 188
        Me.lblPalette9.Tag = "9"
        '
        'lblPalette8
        '
        Me.lblPalette8.BackColor = System.Drawing.Color.FromArgb(CType(51, Byte), CType(51, Byte), CType(51, Byte))
        Me.lblPalette8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette8.Location = New System.Drawing.Point(173, 4)
        Me.lblPalette8.Name = "lblPalette8"
        Me.lblPalette8.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette8.TabIndex = 187
        Me.lblPalette8.Tag = "56"
        '
        'lblPalette3
        '
        Me.lblPalette3.BackColor = System.Drawing.Color.FromArgb(CType(51, Byte), CType(51, Byte), CType(0, Byte))
        Me.lblPalette3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette3.Location = New System.Drawing.Point(53, 4)
        Me.lblPalette3.Name = "lblPalette3"
        Me.lblPalette3.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette3.TabIndex = 182
        Me.lblPalette3.Tag = "52"
        '
        'lblPalette1
        '
        Me.lblPalette1.BackColor = System.Drawing.Color.Black
        Me.lblPalette1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette1.Location = New System.Drawing.Point(5, 4)
        Me.lblPalette1.Name = "lblPalette1"
        Me.lblPalette1.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette1.TabIndex = 180
        Me.lblPalette1.Tag = "1"
        '
        'lblPalette4
        '
        Me.lblPalette4.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(51, Byte), CType(0, Byte))
        Me.lblPalette4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette4.Location = New System.Drawing.Point(77, 4)
        Me.lblPalette4.Name = "lblPalette4"
        Me.lblPalette4.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette4.TabIndex = 183
        Me.lblPalette4.Tag = "51"
        '
        'lblPalette5
        '
        Me.lblPalette5.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(51, Byte), CType(102, Byte))
        Me.lblPalette5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette5.Location = New System.Drawing.Point(101, 4)
        Me.lblPalette5.Name = "lblPalette5"
        Me.lblPalette5.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette5.TabIndex = 184
        Me.lblPalette5.Tag = "49"
        '
        'lblPalette6
        '
        Me.lblPalette6.BackColor = System.Drawing.Color.Navy
        Me.lblPalette6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette6.Location = New System.Drawing.Point(125, 4)
        Me.lblPalette6.Name = "lblPalette6"
        Me.lblPalette6.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette6.TabIndex = 185
        Me.lblPalette6.Tag = "11"
        '
        'lblPalette2
        '
        Me.lblPalette2.BackColor = System.Drawing.Color.FromArgb(CType(153, Byte), CType(51, Byte), CType(0, Byte))
        Me.lblPalette2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette2.Location = New System.Drawing.Point(29, 4)
        Me.lblPalette2.Name = "lblPalette2"
        Me.lblPalette2.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette2.TabIndex = 181
        Me.lblPalette2.Tag = "53"
        '
        'lblPalette7
        '
        Me.lblPalette7.BackColor = System.Drawing.Color.FromArgb(CType(51, Byte), CType(51, Byte), CType(153, Byte))
        Me.lblPalette7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette7.Location = New System.Drawing.Point(149, 4)
        Me.lblPalette7.Name = "lblPalette7"
        Me.lblPalette7.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette7.TabIndex = 186
        Me.lblPalette7.Tag = "55"
        '
        'lblPalette48
        '
        Me.lblPalette48.BackColor = System.Drawing.Color.FromArgb(CType(204, Byte), CType(204, Byte), CType(255, Byte))
        Me.lblPalette48.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette48.Enabled = False
        Me.lblPalette48.Location = New System.Drawing.Point(173, 124)
        Me.lblPalette48.Name = "lblPalette48"
        Me.lblPalette48.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette48.TabIndex = 227
        Me.lblPalette48.Tag = "24"
        Me.lblPalette48.Visible = False
        '
        'lblPalette43
        '
        Me.lblPalette43.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(204, Byte))
        Me.lblPalette43.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette43.Enabled = False
        Me.lblPalette43.Location = New System.Drawing.Point(53, 124)
        Me.lblPalette43.Name = "lblPalette43"
        Me.lblPalette43.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette43.TabIndex = 222
        Me.lblPalette43.Tag = "19"
        Me.lblPalette43.Visible = False
        '
        'lblPalette44
        '
        Me.lblPalette44.BackColor = System.Drawing.Color.FromArgb(CType(204, Byte), CType(255, Byte), CType(255, Byte))
        Me.lblPalette44.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette44.Enabled = False
        Me.lblPalette44.Location = New System.Drawing.Point(77, 124)
        Me.lblPalette44.Name = "lblPalette44"
        Me.lblPalette44.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette44.TabIndex = 223
        Me.lblPalette44.Tag = "20"
        Me.lblPalette44.Visible = False
        '
        'lblPalette45
        '
        Me.lblPalette45.BackColor = System.Drawing.Color.FromArgb(CType(102, Byte), CType(0, Byte), CType(102, Byte))
        Me.lblPalette45.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette45.Enabled = False
        Me.lblPalette45.Location = New System.Drawing.Point(101, 124)
        Me.lblPalette45.Name = "lblPalette45"
        Me.lblPalette45.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette45.TabIndex = 224
        Me.lblPalette45.Tag = "21"
        Me.lblPalette45.Visible = False
        '
        'lblPalette46
        '
        Me.lblPalette46.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(128, Byte), CType(128, Byte))
        Me.lblPalette46.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette46.Enabled = False
        Me.lblPalette46.Location = New System.Drawing.Point(125, 124)
        Me.lblPalette46.Name = "lblPalette46"
        Me.lblPalette46.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette46.TabIndex = 225
        Me.lblPalette46.Tag = "22"
        Me.lblPalette46.Visible = False
        '
        'lblPalette42
        '
        Me.lblPalette42.BackColor = System.Drawing.Color.FromArgb(CType(153, Byte), CType(51, Byte), CType(102, Byte))
        Me.lblPalette42.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette42.Enabled = False
        Me.lblPalette42.Location = New System.Drawing.Point(29, 124)
        Me.lblPalette42.Name = "lblPalette42"
        Me.lblPalette42.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette42.TabIndex = 221
        Me.lblPalette42.Tag = "18"
        Me.lblPalette42.Visible = False
        '
        'lblPalette47
        '
        Me.lblPalette47.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(102, Byte), CType(204, Byte))
        Me.lblPalette47.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette47.Enabled = False
        Me.lblPalette47.Location = New System.Drawing.Point(149, 124)
        Me.lblPalette47.Name = "lblPalette47"
        Me.lblPalette47.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette47.TabIndex = 226
        Me.lblPalette47.Tag = "23"
        Me.lblPalette47.Visible = False
        '
        'lblPalette41
        '
        Me.lblPalette41.BackColor = System.Drawing.Color.FromArgb(CType(153, Byte), CType(153, Byte), CType(255, Byte))
        Me.lblPalette41.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPalette41.Enabled = False
        Me.lblPalette41.Location = New System.Drawing.Point(5, 124)
        Me.lblPalette41.Name = "lblPalette41"
        Me.lblPalette41.Size = New System.Drawing.Size(16, 16)
        Me.lblPalette41.TabIndex = 220
        Me.lblPalette41.Tag = "17"
        Me.lblPalette41.Visible = False
        '
        'frmColors
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(194, 120)
        Me.Controls.Add(Me.lblPalette48)
        Me.Controls.Add(Me.lblPalette43)
        Me.Controls.Add(Me.lblPalette44)
        Me.Controls.Add(Me.lblPalette45)
        Me.Controls.Add(Me.lblPalette46)
        Me.Controls.Add(Me.lblPalette42)
        Me.Controls.Add(Me.lblPalette47)
        Me.Controls.Add(Me.lblPalette41)
        Me.Controls.Add(Me.lblPalette40)
        Me.Controls.Add(Me.lblPalette35)
        Me.Controls.Add(Me.lblPalette36)
        Me.Controls.Add(Me.lblPalette37)
        Me.Controls.Add(Me.lblPalette38)
        Me.Controls.Add(Me.lblPalette34)
        Me.Controls.Add(Me.lblPalette39)
        Me.Controls.Add(Me.lblPalette32)
        Me.Controls.Add(Me.lblPalette27)
        Me.Controls.Add(Me.lblPalette28)
        Me.Controls.Add(Me.lblPalette29)
        Me.Controls.Add(Me.lblPalette30)
        Me.Controls.Add(Me.lblPalette26)
        Me.Controls.Add(Me.lblPalette31)
        Me.Controls.Add(Me.lblPalette24)
        Me.Controls.Add(Me.lblPalette19)
        Me.Controls.Add(Me.lblPalette20)
        Me.Controls.Add(Me.lblPalette21)
        Me.Controls.Add(Me.lblPalette22)
        Me.Controls.Add(Me.lblPalette18)
        Me.Controls.Add(Me.lblPalette23)
        Me.Controls.Add(Me.lblPalette16)
        Me.Controls.Add(Me.lblPalette11)
        Me.Controls.Add(Me.lblPalette12)
        Me.Controls.Add(Me.lblPalette13)
        Me.Controls.Add(Me.lblPalette14)
        Me.Controls.Add(Me.lblPalette10)
        Me.Controls.Add(Me.lblPalette15)
        Me.Controls.Add(Me.lblPalette33)
        Me.Controls.Add(Me.lblPalette25)
        Me.Controls.Add(Me.lblPalette17)
        Me.Controls.Add(Me.lblPalette9)
        Me.Controls.Add(Me.lblPalette8)
        Me.Controls.Add(Me.lblPalette3)
        Me.Controls.Add(Me.lblPalette1)
        Me.Controls.Add(Me.lblPalette4)
        Me.Controls.Add(Me.lblPalette5)
        Me.Controls.Add(Me.lblPalette6)
        Me.Controls.Add(Me.lblPalette2)
        Me.Controls.Add(Me.lblPalette7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(200, 144)
        Me.MinimizeBox = False
        Me.Name = "frmColors"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Color"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
