Namespace Symeren
Partial Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    '開発環境のフォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKakusyuSetteiFBA))
        Me.grpChgPrice3.Controls.Add(Me.Label30)
        Me.grpChgPrice3.Controls.Add(Me.Label40)
        Me.grpChgPrice3.Controls.Add(Me.cmbAmazonCartPercent)
        Me.grpChgPrice3.Controls.Add(Me.chkAmazonCartPercent)
        Me.grpChgPrice3.Controls.Add(Me.cmbAmazonCartYen)
        Me.grpChgPrice3.Controls.Add(Me.chkAmazonCartYen)
        Me.grpChgPrice3.Controls.Add(Me.Label38)
        Me.grpChgPrice3.Controls.Add(Me.Label42)
        Me.grpChgPrice3.Controls.Add(Me.cmbUsedCartPercent)
        Me.grpChgPrice3.Controls.Add(Me.cmbUsedCartYen)
        Me.grpChgPrice3.Controls.Add(Me.Label74)
        Me.grpChgPrice3.Controls.Add(Me.chkUsedCartPercent)
        Me.grpChgPrice3.Controls.Add(Me.chkUsedCartYen)
        Me.grpChgPrice3.Controls.Add(Me.chkCartNotPriceChange)
        Me.grpChgPrice3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpChgPrice3.Location = New System.Drawing.Point(8, 22)
        Me.grpChgPrice3.Name = "grpChgPrice3"
        Me.grpChgPrice3.Size = New System.Drawing.Size(612, 273)
        Me.grpChgPrice3.TabIndex = 1
        Me.grpChgPrice3.TabStop = False
        Me.grpChgPrice3.Text = "  [カート関連設定]  "
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(20, 120)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(211, 15)
        Me.Label76.TabIndex = 21
        Me.Label76.Text = "カート取得可能な新品商品は、"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(20, 48)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(211, 15)
        Me.Label75.TabIndex = 20
        Me.Label75.Text = "カート取得可能な中古商品は、"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Black
        Me.Label24.Location = New System.Drawing.Point(383, 162)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(177, 23)
        Me.Label24.TabIndex = 13
        Me.Label24.Text = "％下げる（マイナスは値上げ）"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbCartNewPercent
        '
        Me.cmbCartNewPercent.Enabled = False
        Me.cmbCartNewPercent.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCartNewPercent.Items.AddRange(New Object() {"0", "0.01", "0.05", "0.1", "0.5", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "-0.01", "-0.05", "-0.1", "-0.2", "-0.3", "-0.5", "-1"})
        Me.cmbCartNewPercent.Location = New System.Drawing.Point(321, 162)
        Me.cmbCartNewPercent.Name = "cmbCartNewPercent"
        Me.cmbCartNewPercent.Size = New System.Drawing.Size(56, 23)
        Me.cmbCartNewPercent.TabIndex = 12
        '
        'chkCartNewPercent
        '
        Me.chkCartNewPercent.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCartNewPercent.Location = New System.Drawing.Point(41, 162)
        Me.chkCartNewPercent.Name = "chkCartNewPercent"
        Me.chkCartNewPercent.Size = New System.Drawing.Size(283, 24)
        Me.chkCartNewPercent.TabIndex = 11
        Me.chkCartNewPercent.Text = "アマゾン以外が新品カートの場合、カート価格から"
        '
        'cmbCartNewYen
        '
        Me.cmbCartNewYen.Enabled = False
        Me.cmbCartNewYen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCartNewYen.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "100", "150", "200", "300", "400", "500", "1000", "-1", "-2", "-3", "-5", "-10", "-15", "-20", "-30", "-50", "-75", "-100"})
        Me.cmbCartNewYen.Location = New System.Drawing.Point(321, 138)
        Me.cmbCartNewYen.Name = "cmbCartNewYen"
        Me.cmbCartNewYen.Size = New System.Drawing.Size(56, 23)
        Me.cmbCartNewYen.TabIndex = 9
        '
        'chkCartNewYen
        '
        Me.chkCartNewYen.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCartNewYen.Location = New System.Drawing.Point(41, 138)
        Me.chkCartNewYen.Name = "chkCartNewYen"
        Me.chkCartNewYen.Size = New System.Drawing.Size(283, 24)
        Me.chkCartNewYen.TabIndex = 8
        Me.chkCartNewYen.Text = "アマゾン以外が新品カートの場合、カート価格から"
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Black
        Me.Label30.Location = New System.Drawing.Point(383, 138)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(177, 23)
        Me.Label30.TabIndex = 10
        Me.Label30.Text = "円下げる（マイナスは値上げ）"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.Black
        Me.Label40.Location = New System.Drawing.Point(357, 215)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(177, 23)
        Me.Label40.TabIndex = 19
        Me.Label40.Text = "％下げる（マイナスは値上げ）"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbAmazonCartPercent
        '
        Me.cmbAmazonCartPercent.Enabled = False
        Me.cmbAmazonCartPercent.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbAmazonCartPercent.Items.AddRange(New Object() {"0", "0.01", "0.05", "0.1", "0.5", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "-0.01", "-0.05", "-0.1", "-0.2", "-0.3", "-0.5", "-1"})
        Me.cmbAmazonCartPercent.Location = New System.Drawing.Point(295, 215)
        Me.cmbAmazonCartPercent.Name = "cmbAmazonCartPercent"
        Me.cmbAmazonCartPercent.Size = New System.Drawing.Size(56, 23)
        Me.cmbAmazonCartPercent.TabIndex = 18
        '
        'chkAmazonCartPercent
        '
        Me.chkAmazonCartPercent.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkAmazonCartPercent.Location = New System.Drawing.Point(41, 215)
        Me.chkAmazonCartPercent.Name = "chkAmazonCartPercent"
        Me.chkAmazonCartPercent.Size = New System.Drawing.Size(255, 24)
        Me.chkAmazonCartPercent.TabIndex = 17
        Me.chkAmazonCartPercent.Text = "アマゾンが新品カートの場合、カート価格から"
        '
        'cmbAmazonCartYen
        '
        Me.cmbAmazonCartYen.Enabled = False
        Me.cmbAmazonCartYen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbAmazonCartYen.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "100", "150", "200", "300", "400", "500", "1000", "-1", "-2", "-3", "-5", "-10", "-15", "-20", "-30", "-50", "-75", "-100"})
        Me.cmbAmazonCartYen.Location = New System.Drawing.Point(295, 190)
        Me.cmbAmazonCartYen.Name = "cmbAmazonCartYen"
        Me.cmbAmazonCartYen.Size = New System.Drawing.Size(56, 23)
        Me.cmbAmazonCartYen.TabIndex = 15
        '
        'chkAmazonCartYen
        '
        Me.chkAmazonCartYen.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkAmazonCartYen.Location = New System.Drawing.Point(41, 189)
        Me.chkAmazonCartYen.Name = "chkAmazonCartYen"
        Me.chkAmazonCartYen.Size = New System.Drawing.Size(255, 24)
        Me.chkAmazonCartYen.TabIndex = 14
        Me.chkAmazonCartYen.Text = "アマゾンが新品カートの場合、カート価格から"
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.Black
        Me.Label38.Location = New System.Drawing.Point(357, 190)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(177, 23)
        Me.Label38.TabIndex = 16
        Me.Label38.Text = "円下げる（マイナスは値上げ）"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.Black
        Me.Label42.Location = New System.Drawing.Point(223, 91)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(177, 23)
        Me.Label42.TabIndex = 7
        Me.Label42.Text = "％下げる（マイナスは値上げ）"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbUsedCartPercent
        '
        Me.cmbUsedCartPercent.Enabled = False
        Me.cmbUsedCartPercent.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbUsedCartPercent.Items.AddRange(New Object() {"0", "0.01", "0.05", "0.1", "0.5", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "-0.01", "-0.05", "-0.1", "-0.2", "-0.3", "-0.5", "-1"})
        Me.cmbUsedCartPercent.Location = New System.Drawing.Point(161, 91)
        Me.cmbUsedCartPercent.Name = "cmbUsedCartPercent"
        Me.cmbUsedCartPercent.Size = New System.Drawing.Size(56, 23)
        Me.cmbUsedCartPercent.TabIndex = 6
        '
        'cmbUsedCartYen
        '
        Me.cmbUsedCartYen.Enabled = False
        Me.cmbUsedCartYen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbUsedCartYen.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "100", "150", "200", "300", "400", "500", "1000", "-1", "-2", "-3", "-5", "-10", "-15", "-20", "-30", "-50", "-75", "-100"})
        Me.cmbUsedCartYen.Location = New System.Drawing.Point(161, 66)
        Me.cmbUsedCartYen.Name = "cmbUsedCartYen"
        Me.cmbUsedCartYen.Size = New System.Drawing.Size(56, 23)
        Me.cmbUsedCartYen.TabIndex = 3
        '
        'Label74
        '
        Me.Label74.BackColor = System.Drawing.Color.Transparent
        Me.Label74.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label74.ForeColor = System.Drawing.Color.Black
        Me.Label74.Location = New System.Drawing.Point(223, 66)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(164, 23)
        Me.Label74.TabIndex = 4
        Me.Label74.Text = "円下げる（マイナスは値上げ）"
        Me.Label74.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUsedCartPercent
        '
        Me.chkUsedCartPercent.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUsedCartPercent.Location = New System.Drawing.Point(41, 91)
        Me.chkUsedCartPercent.Name = "chkUsedCartPercent"
        Me.chkUsedCartPercent.Size = New System.Drawing.Size(137, 24)
        Me.chkUsedCartPercent.TabIndex = 5
        Me.chkUsedCartPercent.Text = "中古カート価格から"
        '
        'chkUsedCartYen
        '
        Me.chkUsedCartYen.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUsedCartYen.Location = New System.Drawing.Point(41, 67)
        Me.chkUsedCartYen.Name = "chkUsedCartYen"
        Me.chkUsedCartYen.Size = New System.Drawing.Size(129, 24)
        Me.chkUsedCartYen.TabIndex = 2
        Me.chkUsedCartYen.Text = "中古カート価格から"
        '
        'chkCartNotPriceChange
        '
        Me.chkCartNotPriceChange.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCartNotPriceChange.Location = New System.Drawing.Point(23, 19)
        Me.chkCartNotPriceChange.Name = "chkCartNotPriceChange"
        Me.chkCartNotPriceChange.Size = New System.Drawing.Size(328, 26)
        Me.chkCartNotPriceChange.TabIndex = 1
        Me.chkCartNotPriceChange.Text = "カート取得している場合は価格を変更しない"
        '
        'tbpChgPrice5
        '
        Me.tbpChgPrice5.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpChgPrice5.Controls.Add(Me.GroupBox13)
        Me.tbpChgPrice5.Controls.Add(Me.GroupBox12)
        Me.tbpChgPrice5.Location = New System.Drawing.Point(4, 23)
        Me.tbpChgPrice5.Name = "tbpChgPrice5"
        Me.tbpChgPrice5.Size = New System.Drawing.Size(728, 536)
        Me.tbpChgPrice5.TabIndex = 8
        Me.tbpChgPrice5.Text = "配送パターン"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Button2)
        Me.GroupBox13.Controls.Add(Me.Button3)
        Me.GroupBox13.Location = New System.Drawing.Point(601, 23)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(97, 121)
        Me.GroupBox13.TabIndex = 10
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "予備エリア"
        Me.GroupBox13.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(10, 19)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "保存"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(10, 86)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "呼び出し"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.DtGrid_ShipGroup)
        Me.GroupBox12.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(27, 23)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(568, 484)
        Me.GroupBox12.TabIndex = 9
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "  [マケプレプライム配送パターン設定]"
        '
        'DtGrid_ShipGroup
        '
        Me.DtGrid_ShipGroup.AllowUserToAddRows = False
        Me.DtGrid_ShipGroup.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DtGrid_ShipGroup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DtGrid_ShipGroup.Location = New System.Drawing.Point(50, 32)
        Me.DtGrid_ShipGroup.Name = "DtGrid_ShipGroup"
        Me.DtGrid_ShipGroup.RowTemplate.Height = 21
        Me.DtGrid_ShipGroup.Size = New System.Drawing.Size(484, 424)
        Me.DtGrid_ShipGroup.TabIndex = 0
        '
        'tbpEtc
        '
        Me.tbpEtc.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpEtc.Controls.Add(Me.grpMailInfo)
        Me.tbpEtc.Controls.Add(Me.grbGoodsSet)
        Me.tbpEtc.Location = New System.Drawing.Point(4, 23)
        Me.tbpEtc.Name = "tbpEtc"
        Me.tbpEtc.Size = New System.Drawing.Size(728, 536)
        Me.tbpEtc.TabIndex = 3
        Me.tbpEtc.Text = "その他"
        '
        'grpMailInfo
        '
        Me.grpMailInfo.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpMailInfo.Controls.Add(Me.chkPopUseSsl)
        Me.grpMailInfo.Controls.Add(Me.chkSmtpUseSsl)
        Me.grpMailInfo.Controls.Add(Me.Label99)
        Me.grpMailInfo.Controls.Add(Me.txtPopPort)
        Me.grpMailInfo.Controls.Add(Me.txtPassWd)
        Me.grpMailInfo.Controls.Add(Me.btnKSend)
        Me.grpMailInfo.Controls.Add(Me.txtSMTPPort)
        Me.grpMailInfo.Controls.Add(Me.Label1)
        Me.grpMailInfo.Controls.Add(Me.txtKeitaiMailAddress)
        Me.grpMailInfo.Controls.Add(Me.BtnSMTPAuth)
        Me.grpMailInfo.Controls.Add(Me.ckbSendKeitai)
        Me.grpMailInfo.Controls.Add(Me.cmbSend)
        Me.grpMailInfo.Controls.Add(Me.txtMailAddress)
        Me.grpMailInfo.Controls.Add(Me.lblMailAddress)
        Me.grpMailInfo.Controls.Add(Me.txtPOPServer)
        Me.grpMailInfo.Controls.Add(Me.lblPOPServer)
        Me.grpMailInfo.Controls.Add(Me.txtSMTPServer)
        Me.grpMailInfo.Controls.Add(Me.lblSMTPServer)
        Me.grpMailInfo.Controls.Add(Me.lblPassWd)
        Me.grpMailInfo.Controls.Add(Me.txtAccount)
        Me.grpMailInfo.Controls.Add(Me.lblAccount)
        Me.grpMailInfo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpMailInfo.Location = New System.Drawing.Point(8, 332)
        Me.grpMailInfo.Name = "grpMailInfo"
        Me.grpMailInfo.Size = New System.Drawing.Size(712, 172)
        Me.grpMailInfo.TabIndex = 1
        Me.grpMailInfo.TabStop = False
        Me.grpMailInfo.Text = "  [メール設定]  "
        '
        'chkPopUseSsl
        '
        Me.chkPopUseSsl.AutoSize = True
        Me.chkPopUseSsl.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkPopUseSsl.Location = New System.Drawing.Point(385, 56)
        Me.chkPopUseSsl.Name = "chkPopUseSsl"
        Me.chkPopUseSsl.Size = New System.Drawing.Size(76, 19)
        Me.chkPopUseSsl.TabIndex = 25
        Me.chkPopUseSsl.Text = "SSL有り"
        Me.chkPopUseSsl.UseVisualStyleBackColor = True
        '
        'chkSmtpUseSsl
        '
        Me.chkSmtpUseSsl.AutoSize = True
        Me.chkSmtpUseSsl.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSmtpUseSsl.Location = New System.Drawing.Point(385, 33)
        Me.chkSmtpUseSsl.Name = "chkSmtpUseSsl"
        Me.chkSmtpUseSsl.Size = New System.Drawing.Size(76, 19)
        Me.chkSmtpUseSsl.TabIndex = 24
        Me.chkSmtpUseSsl.Text = "SSL有り"
        Me.chkSmtpUseSsl.UseVisualStyleBackColor = True
        '
        'Label99
        '
        Me.Label99.BackColor = System.Drawing.Color.Transparent
        Me.Label99.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label99.ForeColor = System.Drawing.Color.Black
        Me.Label99.Location = New System.Drawing.Point(382, 8)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(64, 23)
        Me.Label99.TabIndex = 23
        Me.Label99.Text = "SSL"
        Me.Label99.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPopPort
        '
        Me.txtPopPort.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPopPort.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPopPort.Location = New System.Drawing.Point(318, 57)
        Me.txtPopPort.Name = "txtPopPort"
        Me.txtPopPort.Size = New System.Drawing.Size(56, 22)
        Me.txtPopPort.TabIndex = 22
        '
        'txtPassWd
        '
        Me.txtPassWd.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassWd.Location = New System.Drawing.Point(125, 104)
        Me.txtPassWd.Name = "txtPassWd"
        Me.txtPassWd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassWd.Size = New System.Drawing.Size(184, 22)
        Me.txtPassWd.TabIndex = 9
        '
        'btnKSend
        '
        Me.btnKSend.BackColor = System.Drawing.Color.Gainsboro
        Me.btnKSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnKSend.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKSend.Location = New System.Drawing.Point(384, 128)
        Me.btnKSend.Name = "btnKSend"
        Me.btnKSend.Size = New System.Drawing.Size(104, 23)
        Me.btnKSend.TabIndex = 17
        Me.btnKSend.Text = "送信テスト"
        Me.btnKSend.UseVisualStyleBackColor = False
        '
        'txtSMTPPort
        '
        Me.txtSMTPPort.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSMTPPort.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSMTPPort.Location = New System.Drawing.Point(318, 32)
        Me.txtSMTPPort.Name = "txtSMTPPort"
        Me.txtSMTPPort.Size = New System.Drawing.Size(56, 22)
        Me.txtSMTPPort.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(310, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ポート番号"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtKeitaiMailAddress
        '
        Me.txtKeitaiMailAddress.Enabled = False
        Me.txtKeitaiMailAddress.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtKeitaiMailAddress.Location = New System.Drawing.Point(385, 102)
        Me.txtKeitaiMailAddress.Name = "txtKeitaiMailAddress"
        Me.txtKeitaiMailAddress.Size = New System.Drawing.Size(311, 22)
        Me.txtKeitaiMailAddress.TabIndex = 16
        '
        'BtnSMTPAuth
        '
        Me.BtnSMTPAuth.BackColor = System.Drawing.Color.Gainsboro
        Me.BtnSMTPAuth.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnSMTPAuth.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSMTPAuth.Location = New System.Drawing.Point(466, 29)
        Me.BtnSMTPAuth.Name = "BtnSMTPAuth"
        Me.BtnSMTPAuth.Size = New System.Drawing.Size(160, 23)
        Me.BtnSMTPAuth.TabIndex = 14
        Me.BtnSMTPAuth.Text = "送信サーバー詳細設定"
        Me.BtnSMTPAuth.UseVisualStyleBackColor = False
        '
        'ckbSendKeitai
        '
        Me.ckbSendKeitai.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbSendKeitai.Location = New System.Drawing.Point(384, 78)
        Me.ckbSendKeitai.Name = "ckbSendKeitai"
        Me.ckbSendKeitai.Size = New System.Drawing.Size(312, 24)
        Me.ckbSendKeitai.TabIndex = 15
        Me.ckbSendKeitai.Text = "携帯アドレスに「受注メール」を送信(PCアドレスも可）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cmbSend
        '
        Me.cmbSend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSend.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSend.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cmbSend.Items.AddRange(New Object() {"POP3", "IMAP4"})
        Me.cmbSend.Location = New System.Drawing.Point(467, 54)
        Me.cmbSend.MaxDropDownItems = 2
        Me.cmbSend.Name = "cmbSend"
        Me.cmbSend.Size = New System.Drawing.Size(121, 23)
        Me.cmbSend.TabIndex = 13
        '
        'txtMailAddress
        '
        Me.txtMailAddress.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailAddress.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtMailAddress.Location = New System.Drawing.Point(125, 128)
        Me.txtMailAddress.Name = "txtMailAddress"
        Me.txtMailAddress.Size = New System.Drawing.Size(184, 22)
        Me.txtMailAddress.TabIndex = 11
        '
        'lblMailAddress
        '
        Me.lblMailAddress.BackColor = System.Drawing.Color.Transparent
        Me.lblMailAddress.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMailAddress.ForeColor = System.Drawing.Color.Black
        Me.lblMailAddress.Location = New System.Drawing.Point(11, 128)
        Me.lblMailAddress.Name = "lblMailAddress"
        Me.lblMailAddress.Size = New System.Drawing.Size(93, 23)
        Me.lblMailAddress.TabIndex = 10
        Me.lblMailAddress.Text = "メールアドレス"
        Me.lblMailAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPOPServer
        '
        Me.txtPOPServer.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPOPServer.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPOPServer.Location = New System.Drawing.Point(125, 56)
        Me.txtPOPServer.Name = "txtPOPServer"
        Me.txtPOPServer.Size = New System.Drawing.Size(184, 22)
        Me.txtPOPServer.TabIndex = 5
        '
        'lblPOPServer
        '
        Me.lblPOPServer.BackColor = System.Drawing.Color.Transparent
        Me.lblPOPServer.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPOPServer.ForeColor = System.Drawing.Color.Black
        Me.lblPOPServer.Location = New System.Drawing.Point(11, 56)
        Me.lblPOPServer.Name = "lblPOPServer"
        Me.lblPOPServer.Size = New System.Drawing.Size(108, 23)
        Me.lblPOPServer.TabIndex = 4
        Me.lblPOPServer.Text = "受信サーバ (POP)"
        Me.lblPOPServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSMTPServer
        '
        Me.txtSMTPServer.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSMTPServer.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSMTPServer.Location = New System.Drawing.Point(125, 32)
        Me.txtSMTPServer.Name = "txtSMTPServer"
        Me.txtSMTPServer.Size = New System.Drawing.Size(184, 22)
        Me.txtSMTPServer.TabIndex = 2
        '
        'lblSMTPServer
        '
        Me.lblSMTPServer.BackColor = System.Drawing.Color.Transparent
        Me.lblSMTPServer.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSMTPServer.ForeColor = System.Drawing.Color.Black
        Me.lblSMTPServer.Location = New System.Drawing.Point(11, 32)
        Me.lblSMTPServer.Name = "lblSMTPServer"
        Me.lblSMTPServer.Size = New System.Drawing.Size(119, 23)
        Me.lblSMTPServer.TabIndex = 1
        Me.lblSMTPServer.Text = "送信サーバ (SMTP)"
        Me.lblSMTPServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPassWd
        '
        Me.lblPassWd.BackColor = System.Drawing.Color.Transparent
        Me.lblPassWd.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPassWd.ForeColor = System.Drawing.Color.Black
        Me.lblPassWd.Location = New System.Drawing.Point(11, 104)
        Me.lblPassWd.Name = "lblPassWd"
        Me.lblPassWd.Size = New System.Drawing.Size(93, 23)
        Me.lblPassWd.TabIndex = 8
        Me.lblPassWd.Text = "メールパスワード"
        Me.lblPassWd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAccount
        '
        Me.txtAccount.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAccount.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtAccount.Location = New System.Drawing.Point(125, 80)
        Me.txtAccount.Name = "txtAccount"
        Me.txtAccount.Size = New System.Drawing.Size(184, 22)
        Me.txtAccount.TabIndex = 7
        '
        'lblAccount
        '
        Me.lblAccount.BackColor = System.Drawing.Color.Transparent
        Me.lblAccount.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAccount.ForeColor = System.Drawing.Color.Black
        Me.lblAccount.Location = New System.Drawing.Point(11, 80)
        Me.lblAccount.Name = "lblAccount"
        Me.lblAccount.Size = New System.Drawing.Size(93, 23)
        Me.lblAccount.TabIndex = 6
        Me.lblAccount.Text = "メールアカウント"
        Me.lblAccount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grbGoodsSet
        '
        Me.grbGoodsSet.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grbGoodsSet.Controls.Add(Me.btnShipGroupClear)
        Me.grbGoodsSet.Controls.Add(Me.cmbShipGroup)
        Me.grbGoodsSet.Controls.Add(Me.Label93)
        Me.grbGoodsSet.Controls.Add(Me.cmbSupplierDeclaredDGHZRegulation)
        Me.grbGoodsSet.Controls.Add(Me.Label90)
        Me.grbGoodsSet.Controls.Add(Me.ckbDangerousFeed)
        Me.grbGoodsSet.Controls.Add(Me.GroupBox4)
        Me.grbGoodsSet.Controls.Add(Me.Label25)
        Me.grbGoodsSet.Controls.Add(Me.txtLowPrince)
        Me.grbGoodsSet.Controls.Add(Me.lblLowPrince)
        Me.grbGoodsSet.Controls.Add(Me.lblCondition)
        Me.grbGoodsSet.Controls.Add(Me.cmbCondition)
        Me.grbGoodsSet.Controls.Add(Me.cmbOverSeaDeliv)
        Me.grbGoodsSet.Controls.Add(Me.Label5)
        Me.grbGoodsSet.Controls.Add(Me.cmbSKU)
        Me.grbGoodsSet.Controls.Add(Me.txtComment)
        Me.grbGoodsSet.Controls.Add(Me.ckbComment)
        Me.grbGoodsSet.Controls.Add(Me.ckbSKU)
        Me.grbGoodsSet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grbGoodsSet.Location = New System.Drawing.Point(8, 4)
        Me.grbGoodsSet.Name = "grbGoodsSet"
        Me.grbGoodsSet.Size = New System.Drawing.Size(712, 309)
        Me.grbGoodsSet.TabIndex = 0
        Me.grbGoodsSet.TabStop = False
        Me.grbGoodsSet.Text = "  [商品登録設定]  "
        '
        'btnShipGroupClear
        '
        Me.btnShipGroupClear.BackColor = System.Drawing.Color.Gainsboro
        Me.btnShipGroupClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShipGroupClear.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShipGroupClear.Location = New System.Drawing.Point(642, 278)
        Me.btnShipGroupClear.Name = "btnShipGroupClear"
        Me.btnShipGroupClear.Size = New System.Drawing.Size(54, 23)
        Me.btnShipGroupClear.TabIndex = 57
        Me.btnShipGroupClear.Text = "初期化"
        Me.btnShipGroupClear.UseVisualStyleBackColor = False
        '
        'cmbShipGroup
        '
        Me.cmbShipGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShipGroup.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbShipGroup.Items.AddRange(New Object() {"１１　国内発送のみ配送可", "１２　アジア全域に配送可", "１３　アジア、北米、ヨーロッパ全域に配送可", "１４　海外全域に配送可"})
        Me.cmbShipGroup.Location = New System.Drawing.Point(418, 279)
        Me.cmbShipGroup.Name = "cmbShipGroup"
        Me.cmbShipGroup.Size = New System.Drawing.Size(218, 21)
        Me.cmbShipGroup.TabIndex = 55
        '
        'Label93
        '
        Me.Label93.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label93.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label93.Location = New System.Drawing.Point(333, 277)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(88, 23)
        Me.Label93.TabIndex = 56
        Me.Label93.Text = "配送ｸﾞﾙｰﾌﾟ"
        Me.Label93.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbSupplierDeclaredDGHZRegulation
        '
        Me.cmbSupplierDeclaredDGHZRegulation.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSupplierDeclaredDGHZRegulation.Items.AddRange(New Object() {"該当なし", "not_applicable"})
        Me.cmbSupplierDeclaredDGHZRegulation.Location = New System.Drawing.Point(573, 209)
        Me.cmbSupplierDeclaredDGHZRegulation.Name = "cmbSupplierDeclaredDGHZRegulation"
        Me.cmbSupplierDeclaredDGHZRegulation.Size = New System.Drawing.Size(121, 23)
        Me.cmbSupplierDeclaredDGHZRegulation.TabIndex = 53
        '
        'Label90
        '
        Me.Label90.BackColor = System.Drawing.Color.Transparent
        Me.Label90.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label90.ForeColor = System.Drawing.Color.Black
        Me.Label90.Location = New System.Drawing.Point(459, 209)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(112, 23)
        Me.Label90.TabIndex = 54
        Me.Label90.Text = "危険物該当の該否"
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbDangerousFeed
        '
        Me.ckbDangerousFeed.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbDangerousFeed.Location = New System.Drawing.Point(487, 189)
        Me.ckbDangerousFeed.Name = "ckbDangerousFeed"
        Me.ckbDangerousFeed.Size = New System.Drawing.Size(172, 24)
        Me.ckbDangerousFeed.TabIndex = 52
        Me.ckbDangerousFeed.Text = "危険物関連情報を付加"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkCod)
        Me.GroupBox4.Controls.Add(Me.chkCvs)
        Me.GroupBox4.Location = New System.Drawing.Point(418, 232)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(288, 45)
        Me.GroupBox4.TabIndex = 49
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "初期値"
        '
        'chkCod
        '
        Me.chkCod.AutoSize = True
        Me.chkCod.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.chkCod.Location = New System.Drawing.Point(155, 21)
        Me.chkCod.Name = "chkCod"
        Me.chkCod.Size = New System.Drawing.Size(127, 17)
        Me.chkCod.TabIndex = 48
        Me.chkCod.Text = "代引き決済対象外"
        Me.chkCod.UseVisualStyleBackColor = True
        '
        'chkCvs
        '
        Me.chkCvs.AutoSize = True
        Me.chkCvs.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.chkCvs.Location = New System.Drawing.Point(6, 21)
        Me.chkCvs.Name = "chkCvs"
        Me.chkCvs.Size = New System.Drawing.Size(129, 17)
        Me.chkCvs.TabIndex = 47
        Me.chkCvs.Text = "コンビニ決済対象外"
        Me.chkCvs.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label25.Location = New System.Drawing.Point(8, 194)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 23)
        Me.Label25.TabIndex = 5
        Me.Label25.Text = "海外発送"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLowPrince
        '
        Me.txtLowPrince.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLowPrince.Location = New System.Drawing.Point(109, 250)
        Me.txtLowPrince.MaxLength = 10
        Me.txtLowPrince.Name = "txtLowPrince"
        Me.txtLowPrince.Size = New System.Drawing.Size(200, 22)
        Me.txtLowPrince.TabIndex = 10
        Me.txtLowPrince.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLowPrince
        '
        Me.lblLowPrince.BackColor = System.Drawing.Color.Transparent
        Me.lblLowPrince.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLowPrince.Location = New System.Drawing.Point(7, 250)
        Me.lblLowPrince.Name = "lblLowPrince"
        Me.lblLowPrince.Size = New System.Drawing.Size(106, 23)
        Me.lblLowPrince.TabIndex = 9
        Me.lblLowPrince.Text = "仕入金額既定値"
        Me.lblLowPrince.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCondition
        '
        Me.lblCondition.BackColor = System.Drawing.Color.Transparent
        Me.lblCondition.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCondition.Location = New System.Drawing.Point(8, 222)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.Size = New System.Drawing.Size(80, 23)
        Me.lblCondition.TabIndex = 7
        Me.lblCondition.Text = "コンディション"
        Me.lblCondition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbCondition
        '
        Me.cmbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCondition.Items.AddRange(New Object() {"1 ユーズド商品 - ほぼ新品 ", "2 ユーズド商品 - 非常に良い ", "3 ユーズド商品 - 良い ", "4 ユーズド商品 - 可 ", "5 コレクター商品 - ほぼ新品 ", "6 コレクター商品 - 非常に良い ", "7 コレクター商品 - 良い ", "8 コレクター商品 - 可 ", "10 再生品", "11 新品 "})
        Me.cmbCondition.Location = New System.Drawing.Point(109, 221)
        Me.cmbCondition.MaxDropDownItems = 15
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(280, 24)
        Me.cmbCondition.TabIndex = 8
        '
        'cmbOverSeaDeliv
        '
        Me.cmbOverSeaDeliv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOverSeaDeliv.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbOverSeaDeliv.Items.AddRange(New Object() {"１１　国内発送のみ配送可", "１２　アジア全域に配送可", "１３　アジア、北米、ヨーロッパ全域に配送可", "１４　海外全域に配送可"})
        Me.cmbOverSeaDeliv.Location = New System.Drawing.Point(109, 193)
        Me.cmbOverSeaDeliv.Name = "cmbOverSeaDeliv"
        Me.cmbOverSeaDeliv.Size = New System.Drawing.Size(344, 23)
        Me.cmbOverSeaDeliv.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(299, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(360, 23)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "前半部分の設定を行います。末尾３桁は「００１」形式となります。"
        '
        'cmbSKU
        '
        Me.cmbSKU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSKU.Enabled = False
        Me.cmbSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSKU.Items.AddRange(New Object() {"１．YYYYMMDD", "２．すべて許可"})
        Me.cmbSKU.Location = New System.Drawing.Point(109, 165)
        Me.cmbSKU.Name = "cmbSKU"
        Me.cmbSKU.Size = New System.Drawing.Size(184, 23)
        Me.cmbSKU.TabIndex = 3
        '
        'txtComment
        '
        Me.txtComment.Enabled = False
        Me.txtComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtComment.Location = New System.Drawing.Point(8, 40)
        Me.txtComment.MaxLength = 666
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtComment.Size = New System.Drawing.Size(688, 109)
        Me.txtComment.TabIndex = 1
        '
        'ckbComment
        '
        Me.ckbComment.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbComment.Location = New System.Drawing.Point(8, 16)
        Me.ckbComment.Name = "ckbComment"
        Me.ckbComment.Size = New System.Drawing.Size(288, 24)
        Me.ckbComment.TabIndex = 0
        Me.ckbComment.Text = "コメント欄に定型文（６６６文字以内）を適用"
        '
        'ckbSKU
        '
        Me.ckbSKU.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbSKU.Location = New System.Drawing.Point(8, 165)
        Me.ckbSKU.Name = "ckbSKU"
        Me.ckbSKU.Size = New System.Drawing.Size(96, 24)
        Me.ckbSKU.TabIndex = 2
        Me.ckbSKU.Text = "SKU設定"
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(632, 569)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(104, 30)
        Me.btnQuit.TabIndex = 1
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(520, 569)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(104, 30)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(10, 19)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "保存"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(10, 86)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "呼び出し"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'lblReadBar
        '
        Me.lblReadBar.AutoSize = True
        Me.lblReadBar.BackColor = System.Drawing.Color.Aqua
        Me.lblReadBar.Location = New System.Drawing.Point(57, 579)
        Me.lblReadBar.Name = "lblReadBar"
        Me.lblReadBar.Size = New System.Drawing.Size(60, 12)
        Me.lblReadBar.TabIndex = 2
        Me.lblReadBar.Text = "読み取り中"
        '
        'frmKakusyuSetteiFBA
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(742, 608)
        Me.Controls.Add(Me.lblReadBar)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.tbcEnvironment)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKakusyuSetteiFBA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "情報設定"
        Me.tbcEnvironment.ResumeLayout(False)
        Me.tbpMail1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpMailRecive.ResumeLayout(False)
        Me.grpMailRecive.PerformLayout()
        Me.grbAMPLogon.ResumeLayout(False)
        Me.grbAMPLogon.PerformLayout()
        Me.grpSigneture.ResumeLayout(False)
        Me.grpSigneture.PerformLayout()
        Me.tbpMail2.ResumeLayout(False)
        Me.grpDeliveryAttention.ResumeLayout(False)
        Me.grpDeliveryAttention.PerformLayout()
        Me.tbpDelivCompGreet.ResumeLayout(False)
        Me.tbpYamato.ResumeLayout(False)
        Me.tbpYamato.PerformLayout()
        Me.tbpSashi.ResumeLayout(False)
        Me.tbpSashi.PerformLayout()
        Me.tbpYupack.ResumeLayout(False)
        Me.tbpYupack.PerformLayout()
        Me.tbpSagawa.ResumeLayout(False)
        Me.tbpSagawa.PerformLayout()
        Me.tbp500.ResumeLayout(False)
        Me.tbp500.PerformLayout()
        Me.tbpClickPost.ResumeLayout(False)
        Me.tbpClickPost.PerformLayout()
        Me.tbpYupacket.ResumeLayout(False)
        Me.tbpYupacket.PerformLayout()
        Me.tbpOther1.ResumeLayout(False)
        Me.tbpOther1.PerformLayout()
        Me.tbpOther2.ResumeLayout(False)
        Me.tbpOther2.PerformLayout()
        Me.tbpOther3.ResumeLayout(False)
        Me.tbpOther3.PerformLayout()
        Me.grpOrderConfirm.ResumeLayout(False)
        Me.grpOrderConfirm.PerformLayout()
        Me.tbpOrderSheet.ResumeLayout(False)
        Me.grpOrderSheet.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.nmcPickingTanaWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabNohin.ResumeLayout(False)
        Me.tabNohinsho.ResumeLayout(False)
        Me.tabNohinsho.PerformLayout()
        Me.tabNohinshoAisatu.ResumeLayout(False)
        Me.tabNohinshoAisatu.PerformLayout()
        Me.tabNohinshoShomei.ResumeLayout(False)
        Me.tabNohinshoShomei.PerformLayout()
        Me.tabRyosyusyo.ResumeLayout(False)
        Me.tabRyosyusyo.PerformLayout()
        Me.grpSheetSu.ResumeLayout(False)
        Me.tbpChgPrice1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.grpChgPrice1.ResumeLayout(False)
        Me.grpChgPrice1.PerformLayout()
        Me.tbpChgPrice2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.grpChgPrice2.ResumeLayout(False)
        Me.grpChgPrice2.PerformLayout()
        Me.grpStockJudgment.ResumeLayout(False)
        Me.tbpChgPrice3.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tbpChgPrice4.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.grpChgPrice3.ResumeLayout(False)
        Me.grpChgPrice3.PerformLayout()
        Me.tbpChgPrice5.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        CType(Me.DtGrid_ShipGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpEtc.ResumeLayout(False)
        Me.grpMailInfo.ResumeLayout(False)
        Me.grpMailInfo.PerformLayout()
        Me.grbGoodsSet.ResumeLayout(False)
        Me.grbGoodsSet.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
