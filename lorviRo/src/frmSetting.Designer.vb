Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetting))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.panCommMail = New System.Windows.Forms.Panel()
        Me.txtSubjectString = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkCommMail = New System.Windows.Forms.CheckBox()
        Me.txtLogDeleteMonth = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.lblSendMailOK = New System.Windows.Forms.Label()
        Me.lblNoSendMail = New System.Windows.Forms.Label()
        Me.chkMailSend = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TxtSMTPPort = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.ChkSMTPSSL = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxtFromMailAddr = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.CmdSendTest = New System.Windows.Forms.Button()
        Me.TxtSendtoMailAddr = New System.Windows.Forms.TextBox()
        Me.TxtSMTPPass = New System.Windows.Forms.TextBox()
        Me.TxtSMTPUser = New System.Windows.Forms.TextBox()
        Me.TxtSMTPAddr = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtShareFolderSetting = New System.Windows.Forms.TextBox()
        Me.txtShareFolderLog = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtLanSpeedMaxMB = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.panCheck = New System.Windows.Forms.Panel()
        Me.cmdSettingMail = New System.Windows.Forms.Button()
        Me.cmdSettingService = New System.Windows.Forms.Button()
        Me.lblServiceNum = New System.Windows.Forms.Label()
        Me.chkDiskIO = New System.Windows.Forms.CheckBox()
        Me.chkLanSpeedMaxMB = New System.Windows.Forms.CheckBox()
        Me.cmdChkUnSelectAll = New System.Windows.Forms.Button()
        Me.cmdChkSelectAll = New System.Windows.Forms.Button()
        Me.chkCount = New System.Windows.Forms.CheckBox()
        Me.chkMinute = New System.Windows.Forms.CheckBox()
        Me.chkPageingFile = New System.Windows.Forms.CheckBox()
        Me.chkOther = New System.Windows.Forms.CheckBox()
        Me.chkDriveC = New System.Windows.Forms.CheckBox()
        Me.chkNWReceived = New System.Windows.Forms.CheckBox()
        Me.chkNWSend = New System.Windows.Forms.CheckBox()
        Me.chkMemory = New System.Windows.Forms.CheckBox()
        Me.chkCPU = New System.Windows.Forms.CheckBox()
        Me.lblTitleComm = New System.Windows.Forms.Label()
        Me.lblComm = New System.Windows.Forms.Label()
        Me.lblIndividual = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.lblChange = New System.Windows.Forms.Label()
        Me.txtCPU = New System.Windows.Forms.TextBox()
        Me.txtMemory = New System.Windows.Forms.TextBox()
        Me.txtNWSend = New System.Windows.Forms.TextBox()
        Me.txtNWReceived = New System.Windows.Forms.TextBox()
        Me.txtDriveC = New System.Windows.Forms.TextBox()
        Me.txtDriveOther = New System.Windows.Forms.TextBox()
        Me.txtPageingFile = New System.Windows.Forms.TextBox()
        Me.txtMinute = New System.Windows.Forms.TextBox()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.txtDiskC_GB = New System.Windows.Forms.TextBox()
        Me.txtDISKOther_GB = New System.Windows.Forms.TextBox()
        Me.lstServiceAll = New System.Windows.Forms.ListBox()
        Me.lstServiceSelect = New System.Windows.Forms.ListBox()
        Me.cmdAdd1 = New System.Windows.Forms.Button()
        Me.cmdDel1 = New System.Windows.Forms.Button()
        Me.cmdDelAll = New System.Windows.Forms.Button()
        Me.lstErr = New System.Windows.Forms.ListBox()
        Me.cmdCloseErr = New System.Windows.Forms.Button()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.panService = New System.Windows.Forms.Panel()
        Me.objStatusBar = New System.Windows.Forms.StatusStrip()
        Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtDiskIO = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtDiskIOHour = New System.Windows.Forms.TextBox()
        Me.txtDriveCHour = New System.Windows.Forms.TextBox()
        Me.txtNWReceivedHour = New System.Windows.Forms.TextBox()
        Me.txtNWSendHour = New System.Windows.Forms.TextBox()
        Me.txtMemoryHour = New System.Windows.Forms.TextBox()
        Me.txtCPUHour = New System.Windows.Forms.TextBox()
        Me.txtDiskIOMinute = New System.Windows.Forms.TextBox()
        Me.txtDriveCMinute = New System.Windows.Forms.TextBox()
        Me.txtNWReceivedMinute = New System.Windows.Forms.TextBox()
        Me.txtNWSendMinute = New System.Windows.Forms.TextBox()
        Me.txtMemoryMinute = New System.Windows.Forms.TextBox()
        Me.txtCPUMinute = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.panCommMail.SuspendLayout()
        Me.panCheck.SuspendLayout()
        Me.panService.SuspendLayout()
        Me.objStatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(91, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "CPU"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(72, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "MEMORY"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(30, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "NetWork Send"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(58, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Reveived"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(23, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "DISK  C      "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(65, 177)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "C　以外"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(30, 198)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "PAGEING FILE"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(2, 219)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "連続回数範囲(分)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(119, 26)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "設定ファイル" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "保存共有フォルダ"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 68)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(119, 26)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "ログファイル" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "保存共有フォルダ"
        '
        'panCommMail
        '
        Me.panCommMail.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panCommMail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panCommMail.Controls.Add(Me.txtSubjectString)
        Me.panCommMail.Controls.Add(Me.Label36)
        Me.panCommMail.Controls.Add(Me.Label31)
        Me.panCommMail.Controls.Add(Me.chkCommMail)
        Me.panCommMail.Controls.Add(Me.txtLogDeleteMonth)
        Me.panCommMail.Controls.Add(Me.Label30)
        Me.panCommMail.Controls.Add(Me.lblSendMailOK)
        Me.panCommMail.Controls.Add(Me.lblNoSendMail)
        Me.panCommMail.Controls.Add(Me.chkMailSend)
        Me.panCommMail.Controls.Add(Me.Label23)
        Me.panCommMail.Controls.Add(Me.Label44)
        Me.panCommMail.Controls.Add(Me.TxtSMTPPort)
        Me.panCommMail.Controls.Add(Me.Label43)
        Me.panCommMail.Controls.Add(Me.ChkSMTPSSL)
        Me.panCommMail.Controls.Add(Me.Label16)
        Me.panCommMail.Controls.Add(Me.Label17)
        Me.panCommMail.Controls.Add(Me.TxtFromMailAddr)
        Me.panCommMail.Controls.Add(Me.Label18)
        Me.panCommMail.Controls.Add(Me.CmdSendTest)
        Me.panCommMail.Controls.Add(Me.TxtSendtoMailAddr)
        Me.panCommMail.Controls.Add(Me.TxtSMTPPass)
        Me.panCommMail.Controls.Add(Me.TxtSMTPUser)
        Me.panCommMail.Controls.Add(Me.TxtSMTPAddr)
        Me.panCommMail.Controls.Add(Me.Label19)
        Me.panCommMail.Controls.Add(Me.Label20)
        Me.panCommMail.Controls.Add(Me.Label21)
        Me.panCommMail.Controls.Add(Me.Label22)
        Me.panCommMail.Controls.Add(Me.txtShareFolderSetting)
        Me.panCommMail.Controls.Add(Me.txtShareFolderLog)
        Me.panCommMail.Controls.Add(Me.Label11)
        Me.panCommMail.Controls.Add(Me.Label10)
        Me.panCommMail.Location = New System.Drawing.Point(5, 283)
        Me.panCommMail.Name = "panCommMail"
        Me.panCommMail.Size = New System.Drawing.Size(636, 297)
        Me.panCommMail.TabIndex = 12
        '
        'txtSubjectString
        '
        Me.txtSubjectString.Location = New System.Drawing.Point(333, 97)
        Me.txtSubjectString.MaxLength = 20
        Me.txtSubjectString.Name = "txtSubjectString"
        Me.txtSubjectString.Size = New System.Drawing.Size(92, 19)
        Me.txtSubjectString.TabIndex = 121
        Me.txtSubjectString.TabStop = False
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(240, 100)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(83, 12)
        Me.Label36.TabIndex = 228
        Me.Label36.Text = "メール件名.文字"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label31.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label31.Location = New System.Drawing.Point(183, 12)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(35, 13)
        Me.Label31.TabIndex = 226
        Me.Label31.Text = "か月"
        '
        'chkCommMail
        '
        Me.chkCommMail.AutoSize = True
        Me.chkCommMail.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommMail.Location = New System.Drawing.Point(342, 10)
        Me.chkCommMail.Name = "chkCommMail"
        Me.chkCommMail.Size = New System.Drawing.Size(160, 16)
        Me.chkCommMail.TabIndex = 224
        Me.chkCommMail.TabStop = False
        Me.chkCommMail.Text = "メール設定など、共通を優先"
        Me.chkCommMail.UseVisualStyleBackColor = True
        '
        'txtLogDeleteMonth
        '
        Me.txtLogDeleteMonth.Location = New System.Drawing.Point(134, 9)
        Me.txtLogDeleteMonth.MaxLength = 2
        Me.txtLogDeleteMonth.Name = "txtLogDeleteMonth"
        Me.txtLogDeleteMonth.Size = New System.Drawing.Size(47, 19)
        Me.txtLogDeleteMonth.TabIndex = 120
        Me.txtLogDeleteMonth.TabStop = False
        Me.txtLogDeleteMonth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtLogDeleteMonth.WordWrap = False
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label30.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30.Location = New System.Drawing.Point(37, 6)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(91, 26)
        Me.Label30.TabIndex = 145
        Me.Label30.Text = "ログファイル" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "保持期間(月)"
        '
        'lblSendMailOK
        '
        Me.lblSendMailOK.BackColor = System.Drawing.Color.Blue
        Me.lblSendMailOK.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSendMailOK.ForeColor = System.Drawing.Color.White
        Me.lblSendMailOK.Location = New System.Drawing.Point(463, 119)
        Me.lblSendMailOK.Name = "lblSendMailOK"
        Me.lblSendMailOK.Size = New System.Drawing.Size(80, 42)
        Me.lblSendMailOK.TabIndex = 144
        Me.lblSendMailOK.Text = "送信" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "テストOK"
        Me.lblSendMailOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNoSendMail
        '
        Me.lblNoSendMail.BackColor = System.Drawing.Color.Gray
        Me.lblNoSendMail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNoSendMail.ForeColor = System.Drawing.Color.Yellow
        Me.lblNoSendMail.Location = New System.Drawing.Point(549, 119)
        Me.lblNoSendMail.Name = "lblNoSendMail"
        Me.lblNoSendMail.Size = New System.Drawing.Size(80, 42)
        Me.lblNoSendMail.TabIndex = 143
        Me.lblNoSendMail.Text = "未送信" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "テスト"
        Me.lblNoSendMail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkMailSend
        '
        Me.chkMailSend.AutoSize = True
        Me.chkMailSend.Location = New System.Drawing.Point(134, 99)
        Me.chkMailSend.Name = "chkMailSend"
        Me.chkMailSend.Size = New System.Drawing.Size(95, 16)
        Me.chkMailSend.TabIndex = 142
        Me.chkMailSend.TabStop = False
        Me.chkMailSend.Text = "メール通知する"
        Me.chkMailSend.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Green
        Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(5, 97)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(123, 19)
        Me.Label23.TabIndex = 141
        Me.Label23.Text = "SMTP 設定"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(375, 186)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(113, 12)
        Me.Label44.TabIndex = 140
        Me.Label44.Text = "※ Gmailのときは、587"
        '
        'TxtSMTPPort
        '
        Me.TxtSMTPPort.Location = New System.Drawing.Point(331, 183)
        Me.TxtSMTPPort.MaxLength = 3
        Me.TxtSMTPPort.Name = "TxtSMTPPort"
        Me.TxtSMTPPort.Size = New System.Drawing.Size(40, 19)
        Me.TxtSMTPPort.TabIndex = 127
        Me.TxtSMTPPort.TabStop = False
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(256, 187)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(60, 12)
        Me.Label43.TabIndex = 139
        Me.Label43.Text = "SMTP Port"
        '
        'ChkSMTPSSL
        '
        Me.ChkSMTPSSL.AutoSize = True
        Me.ChkSMTPSSL.Location = New System.Drawing.Point(134, 186)
        Me.ChkSMTPSSL.Name = "ChkSMTPSSL"
        Me.ChkSMTPSSL.Size = New System.Drawing.Size(96, 16)
        Me.ChkSMTPSSL.TabIndex = 138
        Me.ChkSMTPSSL.TabStop = False
        Me.ChkSMTPSSL.Text = "SSLを使用する"
        Me.ChkSMTPSSL.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(64, 187)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(59, 12)
        Me.Label16.TabIndex = 137
        Me.Label16.Text = "SSLの使用"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(21, 224)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(101, 24)
        Me.Label17.TabIndex = 136
        Me.Label17.Text = "※ 複数指定は、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    ,(カンマ)で区切る"
        '
        'TxtFromMailAddr
        '
        Me.TxtFromMailAddr.Location = New System.Drawing.Point(134, 270)
        Me.TxtFromMailAddr.MaxLength = 100
        Me.TxtFromMailAddr.Name = "TxtFromMailAddr"
        Me.TxtFromMailAddr.Size = New System.Drawing.Size(336, 19)
        Me.TxtFromMailAddr.TabIndex = 129
        Me.TxtFromMailAddr.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(15, 273)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(105, 12)
        Me.Label18.TabIndex = 135
        Me.Label18.Text = "送信元メールアドレス"
        '
        'CmdSendTest
        '
        Me.CmdSendTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CmdSendTest.Location = New System.Drawing.Point(350, 119)
        Me.CmdSendTest.Name = "CmdSendTest"
        Me.CmdSendTest.Size = New System.Drawing.Size(75, 42)
        Me.CmdSendTest.TabIndex = 134
        Me.CmdSendTest.TabStop = False
        Me.CmdSendTest.Text = "送信テスト"
        Me.CmdSendTest.UseVisualStyleBackColor = False
        '
        'TxtSendtoMailAddr
        '
        Me.TxtSendtoMailAddr.Location = New System.Drawing.Point(134, 207)
        Me.TxtSendtoMailAddr.Multiline = True
        Me.TxtSendtoMailAddr.Name = "TxtSendtoMailAddr"
        Me.TxtSendtoMailAddr.Size = New System.Drawing.Size(495, 60)
        Me.TxtSendtoMailAddr.TabIndex = 128
        Me.TxtSendtoMailAddr.TabStop = False
        '
        'TxtSMTPPass
        '
        Me.TxtSMTPPass.Location = New System.Drawing.Point(134, 161)
        Me.TxtSMTPPass.Name = "TxtSMTPPass"
        Me.TxtSMTPPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtSMTPPass.Size = New System.Drawing.Size(194, 19)
        Me.TxtSMTPPass.TabIndex = 126
        Me.TxtSMTPPass.TabStop = False
        '
        'TxtSMTPUser
        '
        Me.TxtSMTPUser.Location = New System.Drawing.Point(134, 140)
        Me.TxtSMTPUser.Name = "TxtSMTPUser"
        Me.TxtSMTPUser.Size = New System.Drawing.Size(194, 19)
        Me.TxtSMTPUser.TabIndex = 125
        Me.TxtSMTPUser.TabStop = False
        '
        'TxtSMTPAddr
        '
        Me.TxtSMTPAddr.Location = New System.Drawing.Point(134, 119)
        Me.TxtSMTPAddr.Name = "TxtSMTPAddr"
        Me.TxtSMTPAddr.Size = New System.Drawing.Size(194, 19)
        Me.TxtSMTPAddr.TabIndex = 124
        Me.TxtSMTPAddr.TabStop = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(15, 211)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(105, 12)
        Me.Label19.TabIndex = 133
        Me.Label19.Text = "通知先メールアドレス"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(73, 164)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(52, 12)
        Me.Label20.TabIndex = 132
        Me.Label20.Text = "パスワード"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(80, 143)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(45, 12)
        Me.Label21.TabIndex = 131
        Me.Label21.Text = "ユーザー"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(41, 122)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(81, 12)
        Me.Label22.TabIndex = 130
        Me.Label22.Text = "サーバーアドレス"
        '
        'txtShareFolderSetting
        '
        Me.txtShareFolderSetting.BackColor = System.Drawing.Color.Navy
        Me.txtShareFolderSetting.ForeColor = System.Drawing.Color.White
        Me.txtShareFolderSetting.Location = New System.Drawing.Point(134, 32)
        Me.txtShareFolderSetting.Multiline = True
        Me.txtShareFolderSetting.Name = "txtShareFolderSetting"
        Me.txtShareFolderSetting.ReadOnly = True
        Me.txtShareFolderSetting.Size = New System.Drawing.Size(495, 31)
        Me.txtShareFolderSetting.TabIndex = 150
        Me.txtShareFolderSetting.TabStop = False
        Me.objToolTip.SetToolTip(Me.txtShareFolderSetting, "ドラッグ & ドロップで登録する")
        '
        'txtShareFolderLog
        '
        Me.txtShareFolderLog.BackColor = System.Drawing.Color.Navy
        Me.txtShareFolderLog.ForeColor = System.Drawing.Color.White
        Me.txtShareFolderLog.Location = New System.Drawing.Point(134, 65)
        Me.txtShareFolderLog.Multiline = True
        Me.txtShareFolderLog.Name = "txtShareFolderLog"
        Me.txtShareFolderLog.ReadOnly = True
        Me.txtShareFolderLog.Size = New System.Drawing.Size(495, 29)
        Me.txtShareFolderLog.TabIndex = 151
        Me.txtShareFolderLog.TabStop = False
        Me.objToolTip.SetToolTip(Me.txtShareFolderLog, "ドラッグ & ドロップで登録する")
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.Green
        Me.Label28.Location = New System.Drawing.Point(177, 262)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(179, 12)
        Me.Label28.TabIndex = 147
        Me.Label28.Text = "※ WAN経由の場合100MBとか設定"
        '
        'txtLanSpeedMaxMB
        '
        Me.txtLanSpeedMaxMB.Location = New System.Drawing.Point(125, 258)
        Me.txtLanSpeedMaxMB.MaxLength = 4
        Me.txtLanSpeedMaxMB.Name = "txtLanSpeedMaxMB"
        Me.txtLanSpeedMaxMB.Size = New System.Drawing.Size(40, 19)
        Me.txtLanSpeedMaxMB.TabIndex = 223
        Me.txtLanSpeedMaxMB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtLanSpeedMaxMB.WordWrap = False
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label27.Location = New System.Drawing.Point(10, 261)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(112, 13)
        Me.Label27.TabIndex = 145
        Me.Label27.Text = "LANの母数(MB)※"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(58, 240)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "連続回数"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(117, 31)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(49, 13)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "% 以上"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(176, 32)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 13)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "GB 以下"
        '
        'panCheck
        '
        Me.panCheck.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panCheck.Controls.Add(Me.cmdSettingMail)
        Me.panCheck.Controls.Add(Me.cmdSettingService)
        Me.panCheck.Controls.Add(Me.lblServiceNum)
        Me.panCheck.Controls.Add(Me.chkDiskIO)
        Me.panCheck.Controls.Add(Me.chkLanSpeedMaxMB)
        Me.panCheck.Controls.Add(Me.cmdChkUnSelectAll)
        Me.panCheck.Controls.Add(Me.cmdChkSelectAll)
        Me.panCheck.Controls.Add(Me.chkCount)
        Me.panCheck.Controls.Add(Me.chkMinute)
        Me.panCheck.Controls.Add(Me.chkPageingFile)
        Me.panCheck.Controls.Add(Me.chkOther)
        Me.panCheck.Controls.Add(Me.chkDriveC)
        Me.panCheck.Controls.Add(Me.chkNWReceived)
        Me.panCheck.Controls.Add(Me.chkNWSend)
        Me.panCheck.Controls.Add(Me.chkMemory)
        Me.panCheck.Controls.Add(Me.chkCPU)
        Me.panCheck.Controls.Add(Me.lblTitleComm)
        Me.panCheck.Location = New System.Drawing.Point(337, 5)
        Me.panCheck.Name = "panCheck"
        Me.panCheck.Size = New System.Drawing.Size(216, 276)
        Me.panCheck.TabIndex = 29
        '
        'cmdSettingMail
        '
        Me.cmdSettingMail.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSettingMail.Location = New System.Drawing.Point(129, 80)
        Me.cmdSettingMail.Name = "cmdSettingMail"
        Me.cmdSettingMail.Size = New System.Drawing.Size(78, 23)
        Me.cmdSettingMail.TabIndex = 227
        Me.cmdSettingMail.TabStop = False
        Me.cmdSettingMail.Text = "メール設定"
        Me.cmdSettingMail.UseVisualStyleBackColor = False
        '
        'cmdSettingService
        '
        Me.cmdSettingService.BackColor = System.Drawing.Color.Silver
        Me.cmdSettingService.Location = New System.Drawing.Point(129, 105)
        Me.cmdSettingService.Name = "cmdSettingService"
        Me.cmdSettingService.Size = New System.Drawing.Size(78, 29)
        Me.cmdSettingService.TabIndex = 226
        Me.cmdSettingService.TabStop = False
        Me.cmdSettingService.Text = "サービス設定"
        Me.cmdSettingService.UseVisualStyleBackColor = False
        '
        'lblServiceNum
        '
        Me.lblServiceNum.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblServiceNum.ForeColor = System.Drawing.Color.White
        Me.lblServiceNum.Location = New System.Drawing.Point(177, 255)
        Me.lblServiceNum.Name = "lblServiceNum"
        Me.lblServiceNum.Size = New System.Drawing.Size(30, 18)
        Me.lblServiceNum.TabIndex = 225
        Me.lblServiceNum.Text = "-"
        Me.lblServiceNum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.objToolTip.SetToolTip(Me.lblServiceNum, "監視対象サービスの件数")
        '
        'chkDiskIO
        '
        Me.chkDiskIO.AutoSize = True
        Me.chkDiskIO.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDiskIO.Location = New System.Drawing.Point(11, 128)
        Me.chkDiskIO.Name = "chkDiskIO"
        Me.chkDiskIO.Size = New System.Drawing.Size(70, 16)
        Me.chkDiskIO.TabIndex = 42
        Me.chkDiskIO.TabStop = False
        Me.chkDiskIO.Text = "DISK I/O"
        Me.chkDiskIO.UseVisualStyleBackColor = True
        '
        'chkLanSpeedMaxMB
        '
        Me.chkLanSpeedMaxMB.AutoSize = True
        Me.chkLanSpeedMaxMB.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkLanSpeedMaxMB.Location = New System.Drawing.Point(11, 256)
        Me.chkLanSpeedMaxMB.Name = "chkLanSpeedMaxMB"
        Me.chkLanSpeedMaxMB.Size = New System.Drawing.Size(86, 16)
        Me.chkLanSpeedMaxMB.TabIndex = 41
        Me.chkLanSpeedMaxMB.TabStop = False
        Me.chkLanSpeedMaxMB.Text = "LAN 最大値"
        Me.chkLanSpeedMaxMB.UseVisualStyleBackColor = True
        '
        'cmdChkUnSelectAll
        '
        Me.cmdChkUnSelectAll.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdChkUnSelectAll.Location = New System.Drawing.Point(155, 45)
        Me.cmdChkUnSelectAll.Name = "cmdChkUnSelectAll"
        Me.cmdChkUnSelectAll.Size = New System.Drawing.Size(52, 21)
        Me.cmdChkUnSelectAll.TabIndex = 40
        Me.cmdChkUnSelectAll.TabStop = False
        Me.cmdChkUnSelectAll.Text = "un All"
        Me.objToolTip.SetToolTip(Me.cmdChkUnSelectAll, "チェック.全選択・解除")
        Me.cmdChkUnSelectAll.UseVisualStyleBackColor = True
        '
        'cmdChkSelectAll
        '
        Me.cmdChkSelectAll.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdChkSelectAll.Location = New System.Drawing.Point(155, 22)
        Me.cmdChkSelectAll.Name = "cmdChkSelectAll"
        Me.cmdChkSelectAll.Size = New System.Drawing.Size(52, 21)
        Me.cmdChkSelectAll.TabIndex = 39
        Me.cmdChkSelectAll.TabStop = False
        Me.cmdChkSelectAll.Text = "All"
        Me.objToolTip.SetToolTip(Me.cmdChkSelectAll, "チェック.全選択")
        Me.cmdChkSelectAll.UseVisualStyleBackColor = True
        '
        'chkCount
        '
        Me.chkCount.AutoSize = True
        Me.chkCount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCount.Location = New System.Drawing.Point(11, 235)
        Me.chkCount.Name = "chkCount"
        Me.chkCount.Size = New System.Drawing.Size(72, 16)
        Me.chkCount.TabIndex = 38
        Me.chkCount.TabStop = False
        Me.chkCount.Text = "連続回数"
        Me.chkCount.UseVisualStyleBackColor = True
        '
        'chkMinute
        '
        Me.chkMinute.AutoSize = True
        Me.chkMinute.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMinute.Location = New System.Drawing.Point(11, 214)
        Me.chkMinute.Name = "chkMinute"
        Me.chkMinute.Size = New System.Drawing.Size(68, 16)
        Me.chkMinute.TabIndex = 37
        Me.chkMinute.TabStop = False
        Me.chkMinute.Text = "範囲(分)"
        Me.chkMinute.UseVisualStyleBackColor = True
        '
        'chkPageingFile
        '
        Me.chkPageingFile.AutoSize = True
        Me.chkPageingFile.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkPageingFile.Location = New System.Drawing.Point(11, 192)
        Me.chkPageingFile.Name = "chkPageingFile"
        Me.chkPageingFile.Size = New System.Drawing.Size(100, 16)
        Me.chkPageingFile.TabIndex = 36
        Me.chkPageingFile.TabStop = False
        Me.chkPageingFile.Text = "PAGEING FILE"
        Me.chkPageingFile.UseVisualStyleBackColor = True
        '
        'chkOther
        '
        Me.chkOther.AutoSize = True
        Me.chkOther.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOther.Location = New System.Drawing.Point(11, 171)
        Me.chkOther.Name = "chkOther"
        Me.chkOther.Size = New System.Drawing.Size(60, 16)
        Me.chkOther.TabIndex = 35
        Me.chkOther.TabStop = False
        Me.chkOther.Text = "C 以外"
        Me.chkOther.UseVisualStyleBackColor = True
        '
        'chkDriveC
        '
        Me.chkDriveC.AutoSize = True
        Me.chkDriveC.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDriveC.Location = New System.Drawing.Point(11, 150)
        Me.chkDriveC.Name = "chkDriveC"
        Me.chkDriveC.Size = New System.Drawing.Size(32, 16)
        Me.chkDriveC.TabIndex = 34
        Me.chkDriveC.TabStop = False
        Me.chkDriveC.Text = "C"
        Me.chkDriveC.UseVisualStyleBackColor = True
        '
        'chkNWReceived
        '
        Me.chkNWReceived.AutoSize = True
        Me.chkNWReceived.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkNWReceived.Location = New System.Drawing.Point(11, 107)
        Me.chkNWReceived.Name = "chkNWReceived"
        Me.chkNWReceived.Size = New System.Drawing.Size(92, 16)
        Me.chkNWReceived.TabIndex = 33
        Me.chkNWReceived.TabStop = False
        Me.chkNWReceived.Text = "NW Received"
        Me.chkNWReceived.UseVisualStyleBackColor = True
        '
        'chkNWSend
        '
        Me.chkNWSend.AutoSize = True
        Me.chkNWSend.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkNWSend.Location = New System.Drawing.Point(11, 86)
        Me.chkNWSend.Name = "chkNWSend"
        Me.chkNWSend.Size = New System.Drawing.Size(70, 16)
        Me.chkNWSend.TabIndex = 32
        Me.chkNWSend.TabStop = False
        Me.chkNWSend.Text = "NW Send"
        Me.chkNWSend.UseVisualStyleBackColor = True
        '
        'chkMemory
        '
        Me.chkMemory.AutoSize = True
        Me.chkMemory.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMemory.Location = New System.Drawing.Point(11, 65)
        Me.chkMemory.Name = "chkMemory"
        Me.chkMemory.Size = New System.Drawing.Size(72, 16)
        Me.chkMemory.TabIndex = 31
        Me.chkMemory.TabStop = False
        Me.chkMemory.Text = "MEMORY"
        Me.chkMemory.UseVisualStyleBackColor = True
        '
        'chkCPU
        '
        Me.chkCPU.AutoSize = True
        Me.chkCPU.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCPU.Location = New System.Drawing.Point(11, 44)
        Me.chkCPU.Name = "chkCPU"
        Me.chkCPU.Size = New System.Drawing.Size(47, 16)
        Me.chkCPU.TabIndex = 30
        Me.chkCPU.TabStop = False
        Me.chkCPU.Text = "CPU"
        Me.chkCPU.UseVisualStyleBackColor = True
        '
        'lblTitleComm
        '
        Me.lblTitleComm.AutoSize = True
        Me.lblTitleComm.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitleComm.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitleComm.Location = New System.Drawing.Point(4, 4)
        Me.lblTitleComm.Name = "lblTitleComm"
        Me.lblTitleComm.Size = New System.Drawing.Size(105, 13)
        Me.lblTitleComm.TabIndex = 29
        Me.lblTitleComm.Text = "共通設定を優先"
        '
        'lblComm
        '
        Me.lblComm.BackColor = System.Drawing.Color.Red
        Me.lblComm.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblComm.ForeColor = System.Drawing.Color.White
        Me.lblComm.Location = New System.Drawing.Point(5, 5)
        Me.lblComm.Name = "lblComm"
        Me.lblComm.Size = New System.Drawing.Size(80, 25)
        Me.lblComm.TabIndex = 39
        Me.lblComm.Text = "共通"
        Me.lblComm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblIndividual
        '
        Me.lblIndividual.BackColor = System.Drawing.Color.Blue
        Me.lblIndividual.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIndividual.ForeColor = System.Drawing.Color.White
        Me.lblIndividual.Location = New System.Drawing.Point(5, 32)
        Me.lblIndividual.Name = "lblIndividual"
        Me.lblIndividual.Size = New System.Drawing.Size(80, 25)
        Me.lblIndividual.TabIndex = 111
        Me.lblIndividual.Text = "個別"
        Me.lblIndividual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Silver
        Me.cmdClose.Location = New System.Drawing.Point(559, 5)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 38)
        Me.cmdClose.TabIndex = 112
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "閉じる"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdUpdate
        '
        Me.cmdUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdUpdate.Location = New System.Drawing.Point(559, 47)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(78, 38)
        Me.cmdUpdate.TabIndex = 113
        Me.cmdUpdate.TabStop = False
        Me.cmdUpdate.Text = "保存"
        Me.cmdUpdate.UseVisualStyleBackColor = False
        '
        'lblChange
        '
        Me.lblChange.BackColor = System.Drawing.Color.Yellow
        Me.lblChange.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblChange.ForeColor = System.Drawing.Color.Black
        Me.lblChange.Location = New System.Drawing.Point(559, 88)
        Me.lblChange.Name = "lblChange"
        Me.lblChange.Size = New System.Drawing.Size(78, 36)
        Me.lblChange.TabIndex = 114
        Me.lblChange.Text = "変更"
        Me.lblChange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCPU
        '
        Me.txtCPU.Location = New System.Drawing.Point(125, 47)
        Me.txtCPU.MaxLength = 2
        Me.txtCPU.Name = "txtCPU"
        Me.txtCPU.Size = New System.Drawing.Size(40, 19)
        Me.txtCPU.TabIndex = 200
        Me.txtCPU.Tag = "CPU"
        Me.txtCPU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMemory
        '
        Me.txtMemory.Location = New System.Drawing.Point(125, 68)
        Me.txtMemory.MaxLength = 2
        Me.txtMemory.Name = "txtMemory"
        Me.txtMemory.Size = New System.Drawing.Size(40, 19)
        Me.txtMemory.TabIndex = 201
        Me.txtMemory.Tag = "MEMORY"
        Me.txtMemory.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNWSend
        '
        Me.txtNWSend.Location = New System.Drawing.Point(125, 89)
        Me.txtNWSend.MaxLength = 2
        Me.txtNWSend.Name = "txtNWSend"
        Me.txtNWSend.Size = New System.Drawing.Size(40, 19)
        Me.txtNWSend.TabIndex = 202
        Me.txtNWSend.Tag = "NW Send"
        Me.txtNWSend.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNWReceived
        '
        Me.txtNWReceived.Location = New System.Drawing.Point(125, 110)
        Me.txtNWReceived.MaxLength = 2
        Me.txtNWReceived.Name = "txtNWReceived"
        Me.txtNWReceived.Size = New System.Drawing.Size(40, 19)
        Me.txtNWReceived.TabIndex = 203
        Me.txtNWReceived.Tag = "NW Recevid"
        Me.txtNWReceived.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDriveC
        '
        Me.txtDriveC.Location = New System.Drawing.Point(125, 153)
        Me.txtDriveC.MaxLength = 2
        Me.txtDriveC.Name = "txtDriveC"
        Me.txtDriveC.Size = New System.Drawing.Size(40, 19)
        Me.txtDriveC.TabIndex = 210
        Me.txtDriveC.Tag = "DISK C"
        Me.txtDriveC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDriveOther
        '
        Me.txtDriveOther.Location = New System.Drawing.Point(125, 174)
        Me.txtDriveOther.MaxLength = 2
        Me.txtDriveOther.Name = "txtDriveOther"
        Me.txtDriveOther.Size = New System.Drawing.Size(40, 19)
        Me.txtDriveOther.TabIndex = 212
        Me.txtDriveOther.Tag = "DISK OTHER"
        Me.txtDriveOther.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPageingFile
        '
        Me.txtPageingFile.Location = New System.Drawing.Point(125, 195)
        Me.txtPageingFile.MaxLength = 2
        Me.txtPageingFile.Name = "txtPageingFile"
        Me.txtPageingFile.Size = New System.Drawing.Size(40, 19)
        Me.txtPageingFile.TabIndex = 220
        Me.txtPageingFile.Tag = "Pageing File"
        Me.txtPageingFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMinute
        '
        Me.txtMinute.Location = New System.Drawing.Point(125, 216)
        Me.txtMinute.MaxLength = 2
        Me.txtMinute.Name = "txtMinute"
        Me.txtMinute.Size = New System.Drawing.Size(40, 19)
        Me.txtMinute.TabIndex = 221
        Me.txtMinute.Tag = "分"
        Me.txtMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(125, 237)
        Me.txtCount.MaxLength = 2
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(40, 19)
        Me.txtCount.TabIndex = 222
        Me.txtCount.Tag = "回数"
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDiskC_GB
        '
        Me.txtDiskC_GB.Location = New System.Drawing.Point(185, 154)
        Me.txtDiskC_GB.MaxLength = 3
        Me.txtDiskC_GB.Name = "txtDiskC_GB"
        Me.txtDiskC_GB.Size = New System.Drawing.Size(42, 19)
        Me.txtDiskC_GB.TabIndex = 211
        Me.txtDiskC_GB.Tag = "DISK C"
        Me.txtDiskC_GB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDISKOther_GB
        '
        Me.txtDISKOther_GB.Location = New System.Drawing.Point(185, 175)
        Me.txtDISKOther_GB.MaxLength = 3
        Me.txtDISKOther_GB.Name = "txtDISKOther_GB"
        Me.txtDISKOther_GB.Size = New System.Drawing.Size(42, 19)
        Me.txtDISKOther_GB.TabIndex = 213
        Me.txtDISKOther_GB.Tag = "DISK OTHER"
        Me.txtDISKOther_GB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lstServiceAll
        '
        Me.lstServiceAll.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstServiceAll.FormattingEnabled = True
        Me.lstServiceAll.Location = New System.Drawing.Point(354, 22)
        Me.lstServiceAll.Name = "lstServiceAll"
        Me.lstServiceAll.Size = New System.Drawing.Size(270, 264)
        Me.lstServiceAll.Sorted = True
        Me.lstServiceAll.TabIndex = 126
        Me.lstServiceAll.TabStop = False
        '
        'lstServiceSelect
        '
        Me.lstServiceSelect.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstServiceSelect.FormattingEnabled = True
        Me.lstServiceSelect.Location = New System.Drawing.Point(18, 23)
        Me.lstServiceSelect.Name = "lstServiceSelect"
        Me.lstServiceSelect.Size = New System.Drawing.Size(270, 264)
        Me.lstServiceSelect.Sorted = True
        Me.lstServiceSelect.TabIndex = 127
        Me.lstServiceSelect.TabStop = False
        '
        'cmdAdd1
        '
        Me.cmdAdd1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdAdd1.Location = New System.Drawing.Point(304, 102)
        Me.cmdAdd1.Name = "cmdAdd1"
        Me.cmdAdd1.Size = New System.Drawing.Size(33, 28)
        Me.cmdAdd1.TabIndex = 128
        Me.cmdAdd1.TabStop = False
        Me.cmdAdd1.Text = "<"
        Me.cmdAdd1.UseVisualStyleBackColor = False
        '
        'cmdDel1
        '
        Me.cmdDel1.BackColor = System.Drawing.Color.Silver
        Me.cmdDel1.Location = New System.Drawing.Point(304, 131)
        Me.cmdDel1.Name = "cmdDel1"
        Me.cmdDel1.Size = New System.Drawing.Size(33, 28)
        Me.cmdDel1.TabIndex = 129
        Me.cmdDel1.TabStop = False
        Me.cmdDel1.Text = ">"
        Me.cmdDel1.UseVisualStyleBackColor = False
        '
        'cmdDelAll
        '
        Me.cmdDelAll.BackColor = System.Drawing.Color.Silver
        Me.cmdDelAll.Location = New System.Drawing.Point(304, 160)
        Me.cmdDelAll.Name = "cmdDelAll"
        Me.cmdDelAll.Size = New System.Drawing.Size(33, 28)
        Me.cmdDelAll.TabIndex = 130
        Me.cmdDelAll.TabStop = False
        Me.cmdDelAll.Text = ">>"
        Me.cmdDelAll.UseVisualStyleBackColor = False
        '
        'lstErr
        '
        Me.lstErr.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lstErr.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstErr.FormattingEnabled = True
        Me.lstErr.Location = New System.Drawing.Point(699, 52)
        Me.lstErr.Name = "lstErr"
        Me.lstErr.Size = New System.Drawing.Size(280, 225)
        Me.lstErr.TabIndex = 131
        '
        'cmdCloseErr
        '
        Me.cmdCloseErr.BackColor = System.Drawing.Color.Gray
        Me.cmdCloseErr.ForeColor = System.Drawing.Color.White
        Me.cmdCloseErr.Location = New System.Drawing.Point(681, 5)
        Me.cmdCloseErr.Name = "cmdCloseErr"
        Me.cmdCloseErr.Size = New System.Drawing.Size(117, 38)
        Me.cmdCloseErr.TabIndex = 132
        Me.cmdCloseErr.TabStop = False
        Me.cmdCloseErr.Text = "エラー閉じる"
        Me.cmdCloseErr.UseVisualStyleBackColor = False
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(672, 30)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(236, 34)
        Me.lblMessage.TabIndex = 213
        Me.lblMessage.Text = "-"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label24.Location = New System.Drawing.Point(171, 13)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(4, 264)
        Me.Label24.TabIndex = 214
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label25.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label25.Location = New System.Drawing.Point(351, 7)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(91, 13)
        Me.Label25.TabIndex = 215
        Me.Label25.Text = "サービス一覧"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label26.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label26.Location = New System.Drawing.Point(15, 7)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(126, 13)
        Me.Label26.TabIndex = 216
        Me.Label26.Text = "監視対象.サービス"
        '
        'panService
        '
        Me.panService.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.panService.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panService.Controls.Add(Me.Label25)
        Me.panService.Controls.Add(Me.Label26)
        Me.panService.Controls.Add(Me.lstServiceAll)
        Me.panService.Controls.Add(Me.lstServiceSelect)
        Me.panService.Controls.Add(Me.cmdAdd1)
        Me.panService.Controls.Add(Me.cmdDelAll)
        Me.panService.Controls.Add(Me.cmdDel1)
        Me.panService.Location = New System.Drawing.Point(656, 283)
        Me.panService.Name = "panService"
        Me.panService.Size = New System.Drawing.Size(636, 297)
        Me.panService.TabIndex = 217
        '
        'objStatusBar
        '
        Me.objStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblMessageStatus})
        Me.objStatusBar.Location = New System.Drawing.Point(0, 583)
        Me.objStatusBar.Name = "objStatusBar"
        Me.objStatusBar.Size = New System.Drawing.Size(1292, 22)
        Me.objStatusBar.TabIndex = 218
        Me.objStatusBar.Text = "StatusStrip1"
        '
        'lblMessageStatus
        '
        Me.lblMessageStatus.BackColor = System.Drawing.Color.Navy
        Me.lblMessageStatus.ForeColor = System.Drawing.Color.White
        Me.lblMessageStatus.Name = "lblMessageStatus"
        Me.lblMessageStatus.Size = New System.Drawing.Size(12, 17)
        Me.lblMessageStatus.Text = "-"
        '
        'txtDiskIO
        '
        Me.txtDiskIO.Location = New System.Drawing.Point(125, 131)
        Me.txtDiskIO.MaxLength = 2
        Me.txtDiskIO.Name = "txtDiskIO"
        Me.txtDiskIO.Size = New System.Drawing.Size(40, 19)
        Me.txtDiskIO.TabIndex = 204
        Me.txtDiskIO.Tag = "NW Recevid"
        Me.txtDiskIO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label29.Location = New System.Drawing.Point(58, 134)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(63, 13)
        Me.Label29.TabIndex = 219
        Me.Label29.Text = "DISK I/O"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label32.Location = New System.Drawing.Point(236, 12)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(4, 265)
        Me.Label32.TabIndex = 224
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label33.Location = New System.Drawing.Point(245, 32)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(35, 13)
        Me.Label33.TabIndex = 225
        Me.Label33.Text = "時間"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label34.Location = New System.Drawing.Point(297, 32)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(21, 13)
        Me.Label34.TabIndex = 226
        Me.Label34.Text = "分"
        '
        'txtDiskIOHour
        '
        Me.txtDiskIOHour.Location = New System.Drawing.Point(242, 132)
        Me.txtDiskIOHour.MaxLength = 2
        Me.txtDiskIOHour.Name = "txtDiskIOHour"
        Me.txtDiskIOHour.Size = New System.Drawing.Size(40, 19)
        Me.txtDiskIOHour.TabIndex = 308
        Me.txtDiskIOHour.Tag = "DISK I/O_Hour"
        Me.txtDiskIOHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDriveCHour
        '
        Me.txtDriveCHour.Location = New System.Drawing.Point(242, 154)
        Me.txtDriveCHour.MaxLength = 2
        Me.txtDriveCHour.Name = "txtDriveCHour"
        Me.txtDriveCHour.Size = New System.Drawing.Size(40, 19)
        Me.txtDriveCHour.TabIndex = 310
        Me.txtDriveCHour.Tag = "DISK C_Hour"
        Me.txtDriveCHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNWReceivedHour
        '
        Me.txtNWReceivedHour.Location = New System.Drawing.Point(242, 111)
        Me.txtNWReceivedHour.MaxLength = 2
        Me.txtNWReceivedHour.Name = "txtNWReceivedHour"
        Me.txtNWReceivedHour.Size = New System.Drawing.Size(40, 19)
        Me.txtNWReceivedHour.TabIndex = 306
        Me.txtNWReceivedHour.Tag = "NW_Recevid_Hour"
        Me.txtNWReceivedHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNWSendHour
        '
        Me.txtNWSendHour.Location = New System.Drawing.Point(242, 90)
        Me.txtNWSendHour.MaxLength = 2
        Me.txtNWSendHour.Name = "txtNWSendHour"
        Me.txtNWSendHour.Size = New System.Drawing.Size(40, 19)
        Me.txtNWSendHour.TabIndex = 304
        Me.txtNWSendHour.Tag = "NW Send_Hour"
        Me.txtNWSendHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMemoryHour
        '
        Me.txtMemoryHour.Location = New System.Drawing.Point(242, 69)
        Me.txtMemoryHour.MaxLength = 2
        Me.txtMemoryHour.Name = "txtMemoryHour"
        Me.txtMemoryHour.Size = New System.Drawing.Size(40, 19)
        Me.txtMemoryHour.TabIndex = 302
        Me.txtMemoryHour.Tag = "MEMORY_Hour"
        Me.txtMemoryHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCPUHour
        '
        Me.txtCPUHour.Location = New System.Drawing.Point(242, 48)
        Me.txtCPUHour.MaxLength = 2
        Me.txtCPUHour.Name = "txtCPUHour"
        Me.txtCPUHour.Size = New System.Drawing.Size(40, 19)
        Me.txtCPUHour.TabIndex = 300
        Me.txtCPUHour.Tag = "CPU_Hour / SERVICE_Hour"
        Me.txtCPUHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDiskIOMinute
        '
        Me.txtDiskIOMinute.Location = New System.Drawing.Point(288, 132)
        Me.txtDiskIOMinute.MaxLength = 2
        Me.txtDiskIOMinute.Name = "txtDiskIOMinute"
        Me.txtDiskIOMinute.Size = New System.Drawing.Size(40, 19)
        Me.txtDiskIOMinute.TabIndex = 309
        Me.txtDiskIOMinute.Tag = "NW_Recevid_Minute"
        Me.txtDiskIOMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDriveCMinute
        '
        Me.txtDriveCMinute.Location = New System.Drawing.Point(288, 154)
        Me.txtDriveCMinute.MaxLength = 2
        Me.txtDriveCMinute.Name = "txtDriveCMinute"
        Me.txtDriveCMinute.Size = New System.Drawing.Size(40, 19)
        Me.txtDriveCMinute.TabIndex = 311
        Me.txtDriveCMinute.Tag = "DISK C_Minute"
        Me.txtDriveCMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNWReceivedMinute
        '
        Me.txtNWReceivedMinute.Location = New System.Drawing.Point(288, 111)
        Me.txtNWReceivedMinute.MaxLength = 2
        Me.txtNWReceivedMinute.Name = "txtNWReceivedMinute"
        Me.txtNWReceivedMinute.Size = New System.Drawing.Size(40, 19)
        Me.txtNWReceivedMinute.TabIndex = 307
        Me.txtNWReceivedMinute.Tag = "NW_Recevid_Minute"
        Me.txtNWReceivedMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNWSendMinute
        '
        Me.txtNWSendMinute.Location = New System.Drawing.Point(288, 90)
        Me.txtNWSendMinute.MaxLength = 2
        Me.txtNWSendMinute.Name = "txtNWSendMinute"
        Me.txtNWSendMinute.Size = New System.Drawing.Size(40, 19)
        Me.txtNWSendMinute.TabIndex = 305
        Me.txtNWSendMinute.Tag = "NW Send_Minute"
        Me.txtNWSendMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMemoryMinute
        '
        Me.txtMemoryMinute.Location = New System.Drawing.Point(288, 69)
        Me.txtMemoryMinute.MaxLength = 2
        Me.txtMemoryMinute.Name = "txtMemoryMinute"
        Me.txtMemoryMinute.Size = New System.Drawing.Size(40, 19)
        Me.txtMemoryMinute.TabIndex = 303
        Me.txtMemoryMinute.Tag = "MEMORY_Minute"
        Me.txtMemoryMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCPUMinute
        '
        Me.txtCPUMinute.Location = New System.Drawing.Point(288, 48)
        Me.txtCPUMinute.MaxLength = 2
        Me.txtCPUMinute.Name = "txtCPUMinute"
        Me.txtCPUMinute.Size = New System.Drawing.Size(40, 19)
        Me.txtCPUMinute.TabIndex = 301
        Me.txtCPUMinute.Tag = "CPU_Minute / SERVICE_Minute"
        Me.txtCPUMinute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label35.Location = New System.Drawing.Point(245, 14)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(77, 13)
        Me.Label35.TabIndex = 316
        Me.Label35.Text = "再通知間隔"
        '
        'frmSetting
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1292, 605)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.txtDiskIOMinute)
        Me.Controls.Add(Me.txtDriveCMinute)
        Me.Controls.Add(Me.txtNWReceivedMinute)
        Me.Controls.Add(Me.txtNWSendMinute)
        Me.Controls.Add(Me.txtMemoryMinute)
        Me.Controls.Add(Me.txtCPUMinute)
        Me.Controls.Add(Me.txtDiskIOHour)
        Me.Controls.Add(Me.txtDriveCHour)
        Me.Controls.Add(Me.txtNWReceivedHour)
        Me.Controls.Add(Me.txtNWSendHour)
        Me.Controls.Add(Me.txtMemoryHour)
        Me.Controls.Add(Me.txtCPUHour)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.cmdCloseErr)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.txtDiskIO)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.objStatusBar)
        Me.Controls.Add(Me.txtLanSpeedMaxMB)
        Me.Controls.Add(Me.panService)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lstErr)
        Me.Controls.Add(Me.txtDISKOther_GB)
        Me.Controls.Add(Me.txtDiskC_GB)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.txtMinute)
        Me.Controls.Add(Me.txtPageingFile)
        Me.Controls.Add(Me.txtDriveOther)
        Me.Controls.Add(Me.txtDriveC)
        Me.Controls.Add(Me.txtNWReceived)
        Me.Controls.Add(Me.txtNWSend)
        Me.Controls.Add(Me.txtMemory)
        Me.Controls.Add(Me.txtCPU)
        Me.Controls.Add(Me.lblChange)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblIndividual)
        Me.Controls.Add(Me.lblComm)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.panCommMail)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.panCheck)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label32)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetting"
        Me.Text = "監視項目設定"
        Me.panCommMail.ResumeLayout(False)
        Me.panCommMail.PerformLayout()
        Me.panCheck.ResumeLayout(False)
        Me.panCheck.PerformLayout()
        Me.panService.ResumeLayout(False)
        Me.panService.PerformLayout()
        Me.objStatusBar.ResumeLayout(False)
        Me.objStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
