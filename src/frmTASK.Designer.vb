<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTASK
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTASK))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdAddNew = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.objTime = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstTask = New System.Windows.Forms.ListBox()
        Me.objMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.objMenuDel1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblAddNew = New System.Windows.Forms.Label()
        Me.lblUpDate = New System.Windows.Forms.Label()
        Me.cmbMM = New System.Windows.Forms.ComboBox()
        Me.cmbDD = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbClassification = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTaskName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.chkInvalid = New System.Windows.Forms.CheckBox()
        Me.lblRenBan = New System.Windows.Forms.Label()
        Me.chkInvalidWhere = New System.Windows.Forms.CheckBox()
        Me.cmdReresh = New System.Windows.Forms.Button()
        Me.panMail = New System.Windows.Forms.Panel()
        Me.lblMailOK = New System.Windows.Forms.Label()
        Me.cmdSaveMail = New System.Windows.Forms.Button()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TxtSMTPPort = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.chkSMTPSSL = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TxtFromMailAddr = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtSendMailAddr = New System.Windows.Forms.TextBox()
        Me.TxtSMTPPass = New System.Windows.Forms.TextBox()
        Me.TxtSMTPUser = New System.Windows.Forms.TextBox()
        Me.TxtSMTPAddr = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkMail = New System.Windows.Forms.CheckBox()
        Me.objMenu.SuspendLayout()
        Me.panMail.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Silver
        Me.cmdClose.Location = New System.Drawing.Point(401, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(55, 30)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.TabStop = False
        Me.cmdClose.Text = "閉じる"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdAddNew
        '
        Me.cmdAddNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdAddNew.Location = New System.Drawing.Point(270, 4)
        Me.cmdAddNew.Name = "cmdAddNew"
        Me.cmdAddNew.Size = New System.Drawing.Size(55, 30)
        Me.cmdAddNew.TabIndex = 1
        Me.cmdAddNew.TabStop = False
        Me.cmdAddNew.Text = "新規"
        Me.cmdAddNew.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSave.Location = New System.Drawing.Point(340, 4)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(55, 30)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.TabStop = False
        Me.cmdSave.Text = "保存"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'objTime
        '
        Me.objTime.CalendarFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.objTime.CustomFormat = "HH:mm"
        Me.objTime.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.objTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.objTime.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.objTime.Location = New System.Drawing.Point(82, 263)
        Me.objTime.Name = "objTime"
        Me.objTime.Size = New System.Drawing.Size(74, 23)
        Me.objTime.TabIndex = 21
        Me.objTime.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 269)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "通知時間"
        '
        'lstTask
        '
        Me.lstTask.ContextMenuStrip = Me.objMenu
        Me.lstTask.FormattingEnabled = True
        Me.lstTask.Location = New System.Drawing.Point(5, 137)
        Me.lstTask.Name = "lstTask"
        Me.lstTask.Size = New System.Drawing.Size(450, 121)
        Me.lstTask.TabIndex = 20
        Me.lstTask.TabStop = False
        '
        'objMenu
        '
        Me.objMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objMenuDel1})
        Me.objMenu.Name = "objMenu"
        Me.objMenu.Size = New System.Drawing.Size(123, 26)
        '
        'objMenuDel1
        '
        Me.objMenuDel1.Name = "objMenuDel1"
        Me.objMenuDel1.Size = New System.Drawing.Size(122, 22)
        Me.objMenuDel1.Text = "選択削除"
        '
        'lblAddNew
        '
        Me.lblAddNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblAddNew.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAddNew.Location = New System.Drawing.Point(200, 6)
        Me.lblAddNew.Name = "lblAddNew"
        Me.lblAddNew.Size = New System.Drawing.Size(55, 26)
        Me.lblAddNew.TabIndex = 6
        Me.lblAddNew.Text = "新規"
        Me.lblAddNew.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUpDate
        '
        Me.lblUpDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblUpDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUpDate.Location = New System.Drawing.Point(366, 147)
        Me.lblUpDate.Name = "lblUpDate"
        Me.lblUpDate.Size = New System.Drawing.Size(55, 26)
        Me.lblUpDate.TabIndex = 7
        Me.lblUpDate.Text = "更新"
        Me.lblUpDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbMM
        '
        Me.cmbMM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMM.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbMM.FormattingEnabled = True
        Me.cmbMM.Location = New System.Drawing.Point(56, 8)
        Me.cmbMM.Name = "cmbMM"
        Me.cmbMM.Size = New System.Drawing.Size(54, 21)
        Me.cmbMM.TabIndex = 10
        '
        'cmbDD
        '
        Me.cmbDD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbDD.FormattingEnabled = True
        Me.cmbDD.Location = New System.Drawing.Point(118, 8)
        Me.cmbDD.Name = "cmbDD"
        Me.cmbDD.Size = New System.Drawing.Size(54, 21)
        Me.cmbDD.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "月日"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "分類"
        '
        'cmbClassification
        '
        Me.cmbClassification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClassification.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClassification.FormattingEnabled = True
        Me.cmbClassification.Location = New System.Drawing.Point(55, 35)
        Me.cmbClassification.Name = "cmbClassification"
        Me.cmbClassification.Size = New System.Drawing.Size(117, 21)
        Me.cmbClassification.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "タスク名"
        '
        'txtTaskName
        '
        Me.txtTaskName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTaskName.Location = New System.Drawing.Point(55, 62)
        Me.txtTaskName.MaxLength = 50
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.Size = New System.Drawing.Size(366, 20)
        Me.txtTaskName.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 91)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "内容"
        '
        'txtComment
        '
        Me.txtComment.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtComment.Location = New System.Drawing.Point(55, 88)
        Me.txtComment.MaxLength = 100
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(366, 43)
        Me.txtComment.TabIndex = 14
        Me.txtComment.Text = "xxxxxXXXXXxxxxxXXXXXxxxxxXXXXXxxxxxXXXXXxxxxxXXXXXxxxxxXXXXXxxxxxXXXXXxxxxxXXXXX" & _
    "xxxxxXXXXXxxxxxXXXXX" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(71, 213)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(303, 26)
        Me.lblMessage.TabIndex = 22
        Me.lblMessage.Text = "-"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkInvalid
        '
        Me.chkInvalid.AutoSize = True
        Me.chkInvalid.Location = New System.Drawing.Point(200, 38)
        Me.chkInvalid.Name = "chkInvalid"
        Me.chkInvalid.Size = New System.Drawing.Size(52, 17)
        Me.chkInvalid.TabIndex = 23
        Me.chkInvalid.TabStop = False
        Me.chkInvalid.Text = "無効"
        Me.chkInvalid.UseVisualStyleBackColor = True
        '
        'lblRenBan
        '
        Me.lblRenBan.BackColor = System.Drawing.Color.Navy
        Me.lblRenBan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRenBan.ForeColor = System.Drawing.Color.White
        Me.lblRenBan.Location = New System.Drawing.Point(356, 41)
        Me.lblRenBan.Name = "lblRenBan"
        Me.lblRenBan.Size = New System.Drawing.Size(99, 18)
        Me.lblRenBan.TabIndex = 24
        Me.lblRenBan.Text = "-"
        Me.lblRenBan.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkInvalidWhere
        '
        Me.chkInvalidWhere.AutoSize = True
        Me.chkInvalidWhere.Location = New System.Drawing.Point(287, 268)
        Me.chkInvalidWhere.Name = "chkInvalidWhere"
        Me.chkInvalidWhere.Size = New System.Drawing.Size(109, 17)
        Me.chkInvalidWhere.TabIndex = 25
        Me.chkInvalidWhere.TabStop = False
        Me.chkInvalidWhere.Text = "無効を表示する"
        Me.chkInvalidWhere.UseVisualStyleBackColor = True
        '
        'cmdReresh
        '
        Me.cmdReresh.Image = My.Resources.Resources.DxpTaskSync_10
        Me.cmdReresh.Location = New System.Drawing.Point(402, 259)
        Me.cmdReresh.Name = "cmdReresh"
        Me.cmdReresh.Size = New System.Drawing.Size(54, 31)
        Me.cmdReresh.TabIndex = 27
        Me.cmdReresh.UseVisualStyleBackColor = True
        '
        'panMail
        '
        Me.panMail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panMail.Controls.Add(Me.lblMailOK)
        Me.panMail.Controls.Add(Me.cmdSaveMail)
        Me.panMail.Controls.Add(Me.Label44)
        Me.panMail.Controls.Add(Me.TxtSMTPPort)
        Me.panMail.Controls.Add(Me.Label43)
        Me.panMail.Controls.Add(Me.chkSMTPSSL)
        Me.panMail.Controls.Add(Me.Label15)
        Me.panMail.Controls.Add(Me.TxtFromMailAddr)
        Me.panMail.Controls.Add(Me.Label14)
        Me.panMail.Controls.Add(Me.TxtSendMailAddr)
        Me.panMail.Controls.Add(Me.TxtSMTPPass)
        Me.panMail.Controls.Add(Me.TxtSMTPUser)
        Me.panMail.Controls.Add(Me.TxtSMTPAddr)
        Me.panMail.Controls.Add(Me.Label9)
        Me.panMail.Controls.Add(Me.Label8)
        Me.panMail.Controls.Add(Me.Label6)
        Me.panMail.Controls.Add(Me.Label7)
        Me.panMail.Location = New System.Drawing.Point(4, 313)
        Me.panMail.Name = "panMail"
        Me.panMail.Size = New System.Drawing.Size(450, 197)
        Me.panMail.TabIndex = 28
        '
        'lblMailOK
        '
        Me.lblMailOK.BackColor = System.Drawing.Color.Blue
        Me.lblMailOK.ForeColor = System.Drawing.Color.White
        Me.lblMailOK.Location = New System.Drawing.Point(350, 36)
        Me.lblMailOK.Name = "lblMailOK"
        Me.lblMailOK.Size = New System.Drawing.Size(91, 40)
        Me.lblMailOK.TabIndex = 129
        Me.lblMailOK.Text = "送信OK"
        Me.lblMailOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdSaveMail
        '
        Me.cmdSaveMail.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSaveMail.Location = New System.Drawing.Point(388, 3)
        Me.cmdSaveMail.Name = "cmdSaveMail"
        Me.cmdSaveMail.Size = New System.Drawing.Size(55, 30)
        Me.cmdSaveMail.TabIndex = 128
        Me.cmdSaveMail.TabStop = False
        Me.cmdSaveMail.Text = "保存"
        Me.cmdSaveMail.UseVisualStyleBackColor = False
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(185, 93)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(125, 13)
        Me.Label44.TabIndex = 127
        Me.Label44.Text = "※ Gmailのときは、587"
        '
        'TxtSMTPPort
        '
        Me.TxtSMTPPort.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSMTPPort.Location = New System.Drawing.Point(139, 90)
        Me.TxtSMTPPort.Name = "TxtSMTPPort"
        Me.TxtSMTPPort.Size = New System.Drawing.Size(40, 20)
        Me.TxtSMTPPort.TabIndex = 116
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(66, 94)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(70, 13)
        Me.Label43.TabIndex = 126
        Me.Label43.Text = "SMTP Port"
        '
        'chkSMTPSSL
        '
        Me.chkSMTPSSL.AutoSize = True
        Me.chkSMTPSSL.Location = New System.Drawing.Point(141, 70)
        Me.chkSMTPSSL.Name = "chkSMTPSSL"
        Me.chkSMTPSSL.Size = New System.Drawing.Size(106, 17)
        Me.chkSMTPSSL.TabIndex = 125
        Me.chkSMTPSSL.TabStop = False
        Me.chkSMTPSSL.Text = "SSLを使用する"
        Me.chkSMTPSSL.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(31, 71)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(105, 13)
        Me.Label15.TabIndex = 124
        Me.Label15.Text = "SMTP SSLの使用"
        '
        'TxtFromMailAddr
        '
        Me.TxtFromMailAddr.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtFromMailAddr.Location = New System.Drawing.Point(139, 172)
        Me.TxtFromMailAddr.Name = "TxtFromMailAddr"
        Me.TxtFromMailAddr.Size = New System.Drawing.Size(222, 20)
        Me.TxtFromMailAddr.TabIndex = 118
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(20, 175)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(116, 13)
        Me.Label14.TabIndex = 123
        Me.Label14.Text = "送信元メールアドレス"
        '
        'TxtSendMailAddr
        '
        Me.TxtSendMailAddr.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSendMailAddr.Location = New System.Drawing.Point(139, 111)
        Me.TxtSendMailAddr.Multiline = True
        Me.TxtSendMailAddr.Name = "TxtSendMailAddr"
        Me.TxtSendMailAddr.Size = New System.Drawing.Size(303, 60)
        Me.TxtSendMailAddr.TabIndex = 117
        '
        'TxtSMTPPass
        '
        Me.TxtSMTPPass.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSMTPPass.Location = New System.Drawing.Point(138, 47)
        Me.TxtSMTPPass.Name = "TxtSMTPPass"
        Me.TxtSMTPPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtSMTPPass.Size = New System.Drawing.Size(142, 20)
        Me.TxtSMTPPass.TabIndex = 115
        '
        'TxtSMTPUser
        '
        Me.TxtSMTPUser.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSMTPUser.Location = New System.Drawing.Point(138, 26)
        Me.TxtSMTPUser.Name = "TxtSMTPUser"
        Me.TxtSMTPUser.Size = New System.Drawing.Size(142, 20)
        Me.TxtSMTPUser.TabIndex = 114
        '
        'TxtSMTPAddr
        '
        Me.TxtSMTPAddr.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSMTPAddr.Location = New System.Drawing.Point(138, 5)
        Me.TxtSMTPAddr.Name = "TxtSMTPAddr"
        Me.TxtSMTPAddr.Size = New System.Drawing.Size(244, 20)
        Me.TxtSMTPAddr.TabIndex = 113
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(20, 114)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(118, 26)
        Me.Label9.TabIndex = 122
        Me.Label9.Text = "通知先メールアドレス" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(複数指定は,(カンマ))"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(43, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(92, 13)
        Me.Label8.TabIndex = 121
        Me.Label8.Text = "STMPパスワード"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(50, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 13)
        Me.Label6.TabIndex = 120
        Me.Label6.Text = "STMPユーザー"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 13)
        Me.Label7.TabIndex = 119
        Me.Label7.Text = "SMTPサーバーアドレス"
        '
        'chkMail
        '
        Me.chkMail.AutoSize = True
        Me.chkMail.Location = New System.Drawing.Point(5, 292)
        Me.chkMail.Name = "chkMail"
        Me.chkMail.Size = New System.Drawing.Size(104, 17)
        Me.chkMail.TabIndex = 29
        Me.chkMail.TabStop = False
        Me.chkMail.Text = "メール通知する"
        Me.chkMail.UseVisualStyleBackColor = True
        '
        'frmTASK
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(459, 515)
        Me.Controls.Add(Me.chkMail)
        Me.Controls.Add(Me.panMail)
        Me.Controls.Add(Me.cmdReresh)
        Me.Controls.Add(Me.chkInvalidWhere)
        Me.Controls.Add(Me.lblRenBan)
        Me.Controls.Add(Me.chkInvalid)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtTaskName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbClassification)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbDD)
        Me.Controls.Add(Me.cmbMM)
        Me.Controls.Add(Me.lblUpDate)
        Me.Controls.Add(Me.lblAddNew)
        Me.Controls.Add(Me.lstTask)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.objTime)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdAddNew)
        Me.Controls.Add(Me.cmdClose)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTASK"
        Me.Text = "タスクの登録"
        Me.objMenu.ResumeLayout(False)
        Me.panMail.ResumeLayout(False)
        Me.panMail.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdAddNew As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents objTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstTask As System.Windows.Forms.ListBox
    Friend WithEvents lblAddNew As System.Windows.Forms.Label
    Friend WithEvents lblUpDate As System.Windows.Forms.Label
    Friend WithEvents cmbMM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDD As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbClassification As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents chkInvalid As System.Windows.Forms.CheckBox
    Friend WithEvents lblRenBan As System.Windows.Forms.Label
    Friend WithEvents chkInvalidWhere As System.Windows.Forms.CheckBox
    Friend WithEvents cmdReresh As System.Windows.Forms.Button
    Friend WithEvents objMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents objMenuDel1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panMail As System.Windows.Forms.Panel
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents TxtSMTPPort As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents chkSMTPSSL As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TxtFromMailAddr As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TxtSendMailAddr As System.Windows.Forms.TextBox
    Friend WithEvents TxtSMTPPass As System.Windows.Forms.TextBox
    Friend WithEvents TxtSMTPUser As System.Windows.Forms.TextBox
    Friend WithEvents TxtSMTPAddr As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkMail As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSaveMail As System.Windows.Forms.Button
    Friend WithEvents lblMailOK As System.Windows.Forms.Label
End Class
