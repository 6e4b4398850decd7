Namespace Symeren
Partial Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        '
        'tbp500
        '
        Me.tbp500.Name = "tbp500"
        Me.tbp500.Size = New System.Drawing.Size(688, 136)
        Me.tbp500.TabIndex = 4
        Me.tbp500.Text = "レターパック"
        Me.tbp500.UseVisualStyleBackColor = True
        '
        'txt500
        '
        Me.txt500.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt500.Location = New System.Drawing.Point(0, 0)
        Me.txt500.Multiline = True
        Me.txt500.Name = "txt500"
        Me.txt500.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt500.Size = New System.Drawing.Size(692, 142)
        Me.txt500.TabIndex = 2
        '
        'tbpClickPost
        '
        Me.tbpClickPost.Controls.Add(Me.txtClickPost)
        Me.tbpClickPost.Location = New System.Drawing.Point(4, 23)
        Me.tbpClickPost.Name = "tbpClickPost"
        Me.tbpClickPost.Size = New System.Drawing.Size(688, 136)
        Me.tbpClickPost.TabIndex = 6
        Me.tbpClickPost.Text = "クリックポスト"
        Me.tbpClickPost.UseVisualStyleBackColor = True
        '
        'txtClickPost
        '
        Me.txtClickPost.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtClickPost.Location = New System.Drawing.Point(-2, -3)
        Me.txtClickPost.Multiline = True
        Me.txtClickPost.Name = "txtClickPost"
        Me.txtClickPost.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtClickPost.Size = New System.Drawing.Size(692, 142)
        Me.txtClickPost.TabIndex = 3
        '
        'tbpYupacket
        '
        Me.tbpYupacket.Controls.Add(Me.txtYuPacket)
        Me.tbpYupacket.Location = New System.Drawing.Point(4, 23)
        Me.tbpYupacket.Name = "tbpYupacket"
        Me.tbpYupacket.Size = New System.Drawing.Size(688, 136)
        Me.tbpYupacket.TabIndex = 7
        Me.tbpYupacket.Text = "ゆうパケット"
        Me.tbpYupacket.UseVisualStyleBackColor = True
        '
        'txtYuPacket
        '
        Me.txtYuPacket.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYuPacket.Location = New System.Drawing.Point(-2, -3)
        Me.txtYuPacket.Multiline = True
        Me.txtYuPacket.Name = "txtYuPacket"
        Me.txtYuPacket.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtYuPacket.Size = New System.Drawing.Size(692, 142)
        Me.txtYuPacket.TabIndex = 3
        '
        'tbpOther1
        '
        Me.tbpOther1.Controls.Add(Me.txtOther1)
        Me.tbpOther1.Location = New System.Drawing.Point(4, 23)
        Me.tbpOther1.Name = "tbpOther1"
        Me.tbpOther1.Size = New System.Drawing.Size(688, 136)
        Me.tbpOther1.TabIndex = 5
        Me.tbpOther1.Text = "その他1"
        Me.tbpOther1.UseVisualStyleBackColor = True
        '
        'txtOther1
        '
        Me.txtOther1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOther1.Location = New System.Drawing.Point(0, 0)
        Me.txtOther1.Multiline = True
        Me.txtOther1.Name = "txtOther1"
        Me.txtOther1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOther1.Size = New System.Drawing.Size(692, 142)
        Me.txtOther1.TabIndex = 2
        '
        'tbpOther2
        '
        Me.tbpOther2.Controls.Add(Me.txtOther2)
        Me.tbpOther2.Location = New System.Drawing.Point(4, 23)
        Me.tbpOther2.Name = "tbpOther2"
        Me.tbpOther2.Size = New System.Drawing.Size(688, 136)
        Me.tbpOther2.TabIndex = 8
        Me.tbpOther2.Text = "その他2"
        Me.tbpOther2.UseVisualStyleBackColor = True
        '
        'txtOther2
        '
        Me.txtOther2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOther2.Location = New System.Drawing.Point(-2, -3)
        Me.txtOther2.Multiline = True
        Me.txtOther2.Name = "txtOther2"
        Me.txtOther2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOther2.Size = New System.Drawing.Size(692, 142)
        Me.txtOther2.TabIndex = 3
        '
        'tbpOther3
        '
        Me.tbpOther3.Controls.Add(Me.txtOther3)
        Me.tbpOther3.Location = New System.Drawing.Point(4, 23)
        Me.tbpOther3.Name = "tbpOther3"
        Me.tbpOther3.Size = New System.Drawing.Size(688, 136)
        Me.tbpOther3.TabIndex = 9
        Me.tbpOther3.Text = "その他3"
        Me.tbpOther3.UseVisualStyleBackColor = True
        '
        'txtOther3
        '
        Me.txtOther3.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOther3.Location = New System.Drawing.Point(-2, -3)
        Me.txtOther3.Multiline = True
        Me.txtOther3.Name = "txtOther3"
        Me.txtOther3.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOther3.Size = New System.Drawing.Size(692, 142)
        Me.txtOther3.TabIndex = 3
        '
        'lblDelivCompGreet
        '
        Me.lblDelivCompGreet.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDelivCompGreet.Location = New System.Drawing.Point(8, 122)
        Me.lblDelivCompGreet.Name = "lblDelivCompGreet"
        Me.lblDelivCompGreet.Size = New System.Drawing.Size(80, 16)
        Me.lblDelivCompGreet.TabIndex = 0
        Me.lblDelivCompGreet.Text = "発送連絡"
        '
        'lblDelivAttenGreet
        '
        Me.lblDelivAttenGreet.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDelivAttenGreet.Location = New System.Drawing.Point(8, 16)
        Me.lblDelivAttenGreet.Name = "lblDelivAttenGreet"
        Me.lblDelivAttenGreet.Size = New System.Drawing.Size(88, 16)
        Me.lblDelivAttenGreet.TabIndex = 18
        Me.lblDelivAttenGreet.Text = "あいさつ文"
        '
        'txtDeliveryGreeting
        '
        Me.txtDeliveryGreeting.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDeliveryGreeting.Location = New System.Drawing.Point(8, 32)
        Me.txtDeliveryGreeting.Multiline = True
        Me.txtDeliveryGreeting.Name = "txtDeliveryGreeting"
        Me.txtDeliveryGreeting.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDeliveryGreeting.Size = New System.Drawing.Size(696, 87)
        Me.txtDeliveryGreeting.TabIndex = 0
        '
        'grpOrderConfirm
        '
        Me.grpOrderConfirm.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpOrderConfirm.Controls.Add(Me.lblOConfGreet1)
        Me.grpOrderConfirm.Controls.Add(Me.txtOConfGreet1)
        Me.grpOrderConfirm.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpOrderConfirm.Location = New System.Drawing.Point(8, 8)
        Me.grpOrderConfirm.Name = "grpOrderConfirm"
        Me.grpOrderConfirm.Size = New System.Drawing.Size(712, 137)
        Me.grpOrderConfirm.TabIndex = 0
        Me.grpOrderConfirm.TabStop = False
        Me.grpOrderConfirm.Text = "  [受注連絡メール]  "
        '
        'lblOConfGreet1
        '
        Me.lblOConfGreet1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOConfGreet1.Location = New System.Drawing.Point(16, 16)
        Me.lblOConfGreet1.Name = "lblOConfGreet1"
        Me.lblOConfGreet1.Size = New System.Drawing.Size(200, 16)
        Me.lblOConfGreet1.TabIndex = 18
        Me.lblOConfGreet1.Text = "あいさつ文１．（新規顧客用）"
        '
        'txtOConfGreet1
        '
        Me.txtOConfGreet1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOConfGreet1.Location = New System.Drawing.Point(8, 32)
        Me.txtOConfGreet1.Multiline = True
        Me.txtOConfGreet1.Name = "txtOConfGreet1"
        Me.txtOConfGreet1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOConfGreet1.Size = New System.Drawing.Size(696, 99)
        Me.txtOConfGreet1.TabIndex = 0
        '
        'tbpOrderSheet
        '
        Me.tbpOrderSheet.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpOrderSheet.Controls.Add(Me.grpOrderSheet)
        Me.tbpOrderSheet.Location = New System.Drawing.Point(4, 23)
        Me.tbpOrderSheet.Name = "tbpOrderSheet"
        Me.tbpOrderSheet.Size = New System.Drawing.Size(728, 536)
        Me.tbpOrderSheet.TabIndex = 5
        Me.tbpOrderSheet.Text = "納品書・ラベル"
        '
        'grpOrderSheet
        '
        Me.grpOrderSheet.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpOrderSheet.Controls.Add(Me.GroupBox11)
        Me.grpOrderSheet.Controls.Add(Me.ckbPhonePrint)
        Me.grpOrderSheet.Controls.Add(Me.GroupBox3)
        Me.grpOrderSheet.Controls.Add(Me.chkRyosyusyo)
        Me.grpOrderSheet.Controls.Add(Me.TabNohin)
        Me.grpOrderSheet.Controls.Add(Me.grpSheetSu)
        Me.grpOrderSheet.Controls.Add(Me.rdbSeparatePrint)
        Me.grpOrderSheet.Controls.Add(Me.rdbOneSheetPrint)
        Me.grpOrderSheet.Controls.Add(Me.ckbSeparatePrint)
        Me.grpOrderSheet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpOrderSheet.Location = New System.Drawing.Point(8, 8)
        Me.grpOrderSheet.Name = "grpOrderSheet"
        Me.grpOrderSheet.Size = New System.Drawing.Size(712, 511)
        Me.grpOrderSheet.TabIndex = 0
        Me.grpOrderSheet.TabStop = False
        Me.grpOrderSheet.Text = "  [納品書・ラベル設定]  "
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.nmcPickingTanaWidth)
        Me.GroupBox11.Controls.Add(Me.Label98)
        Me.GroupBox11.Controls.Add(Me.cmbPickingIndex)
        Me.GroupBox11.Controls.Add(Me.Label96)
        Me.GroupBox11.Location = New System.Drawing.Point(326, 90)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(376, 70)
        Me.GroupBox11.TabIndex = 8
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "ピッキング票"
        '
        'nmcPickingTanaWidth
        '
        Me.nmcPickingTanaWidth.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nmcPickingTanaWidth.Location = New System.Drawing.Point(292, 25)
        Me.nmcPickingTanaWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.nmcPickingTanaWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nmcPickingTanaWidth.Name = "nmcPickingTanaWidth"
        Me.nmcPickingTanaWidth.Size = New System.Drawing.Size(40, 22)
        Me.nmcPickingTanaWidth.TabIndex = 14
        Me.nmcPickingTanaWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label98
        '
        Me.Label98.AutoSize = True
        Me.Label98.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label98.Location = New System.Drawing.Point(162, 27)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(89, 15)
        Me.Label98.TabIndex = 12
        Me.Label98.Text = "棚文字の長さ"
        '
        'cmbPickingIndex
        '
        Me.cmbPickingIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPickingIndex.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbPickingIndex.FormattingEnabled = True
        Me.cmbPickingIndex.Items.AddRange(New Object() {"連番", "棚コード"})
        Me.cmbPickingIndex.Location = New System.Drawing.Point(76, 22)
        Me.cmbPickingIndex.Name = "cmbPickingIndex"
        Me.cmbPickingIndex.Size = New System.Drawing.Size(73, 23)
        Me.cmbPickingIndex.TabIndex = 10
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label96.Location = New System.Drawing.Point(8, 27)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(48, 15)
        Me.Label96.TabIndex = 9
        Me.Label96.Text = "見出し"
        '
        'ckbPhonePrint
        '
        Me.ckbPhonePrint.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbPhonePrint.Location = New System.Drawing.Point(16, 66)
        Me.ckbPhonePrint.Name = "ckbPhonePrint"
        Me.ckbPhonePrint.Size = New System.Drawing.Size(304, 24)
        Me.ckbPhonePrint.TabIndex = 7
        Me.ckbPhonePrint.Text = "宛名ラベルに電話番号を印刷する"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.cmbNohinsyoType)
        Me.GroupBox3.Controls.Add(Me.cmbNohinsyoSize)
        Me.GroupBox3.Controls.Add(Me.Label34)
        Me.GroupBox3.Location = New System.Drawing.Point(326, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(376, 74)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "納品書"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.Location = New System.Drawing.Point(8, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(67, 15)
        Me.Label23.TabIndex = 7
        Me.Label23.Text = "印刷方式"
        '
        'cmbNohinsyoType
        '
        Me.cmbNohinsyoType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNohinsyoType.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbNohinsyoType.FormattingEnabled = True
        Me.cmbNohinsyoType.Items.AddRange(New Object() {"従来式", "新方式"})
        Me.cmbNohinsyoType.Location = New System.Drawing.Point(76, 20)
        Me.cmbNohinsyoType.Name = "cmbNohinsyoType"
        Me.cmbNohinsyoType.Size = New System.Drawing.Size(73, 23)
        Me.cmbNohinsyoType.TabIndex = 6
        '
        'cmbNohinsyoSize
        '
        Me.cmbNohinsyoSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNohinsyoSize.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbNohinsyoSize.FormattingEnabled = True
        Me.cmbNohinsyoSize.Items.AddRange(New Object() {"A4", "B5", "A5"})
        Me.cmbNohinsyoSize.Location = New System.Drawing.Point(239, 20)
        Me.cmbNohinsyoSize.Name = "cmbNohinsyoSize"
        Me.cmbNohinsyoSize.Size = New System.Drawing.Size(122, 23)
        Me.cmbNohinsyoSize.TabIndex = 1
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label34.Location = New System.Drawing.Point(153, 23)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(87, 15)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "納品書サイズ"
        '
        'chkRyosyusyo
        '
        Me.chkRyosyusyo.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkRyosyusyo.Location = New System.Drawing.Point(16, 119)
        Me.chkRyosyusyo.Name = "chkRyosyusyo"
        Me.chkRyosyusyo.Size = New System.Drawing.Size(304, 24)
        Me.chkRyosyusyo.TabIndex = 3
        Me.chkRyosyusyo.Text = "領収書・取引明細を納品書に追加する"
        '
        'TabNohin
        '
        Me.TabNohin.Controls.Add(Me.tabNohinsho)
        Me.TabNohin.Controls.Add(Me.tabNohinshoAisatu)
        Me.TabNohin.Controls.Add(Me.tabNohinshoShomei)
        Me.TabNohin.Controls.Add(Me.tabRyosyusyo)
        Me.TabNohin.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabNohin.Location = New System.Drawing.Point(11, 228)
        Me.TabNohin.Name = "TabNohin"
        Me.TabNohin.SelectedIndex = 0
        Me.TabNohin.Size = New System.Drawing.Size(695, 277)
        Me.TabNohin.TabIndex = 6
        '
        'tabNohinsho
        '
        Me.tabNohinsho.Controls.Add(Me.txtNohinsho)
        Me.tabNohinsho.Location = New System.Drawing.Point(4, 25)
        Me.tabNohinsho.Name = "tabNohinsho"
        Me.tabNohinsho.Padding = New System.Windows.Forms.Padding(3)
        Me.tabNohinsho.Size = New System.Drawing.Size(687, 248)
        Me.tabNohinsho.TabIndex = 3
        Me.tabNohinsho.Text = "納品書"
        Me.tabNohinsho.UseVisualStyleBackColor = True
        '
        'txtNohinsho
        '
        Me.txtNohinsho.Location = New System.Drawing.Point(0, 2)
        Me.txtNohinsho.Multiline = True
        Me.txtNohinsho.Name = "txtNohinsho"
        Me.txtNohinsho.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtNohinsho.Size = New System.Drawing.Size(687, 250)
        Me.txtNohinsho.TabIndex = 0
        '
        'tabNohinshoAisatu
        '
        Me.tabNohinshoAisatu.Controls.Add(Me.txtOrderSheetAgree)
        Me.tabNohinshoAisatu.Location = New System.Drawing.Point(4, 25)
        Me.tabNohinshoAisatu.Name = "tabNohinshoAisatu"
        Me.tabNohinshoAisatu.Padding = New System.Windows.Forms.Padding(3)
        Me.tabNohinshoAisatu.Size = New System.Drawing.Size(687, 248)
        Me.tabNohinshoAisatu.TabIndex = 0
        Me.tabNohinshoAisatu.Text = "納品書あいさつ文"
        Me.tabNohinshoAisatu.UseVisualStyleBackColor = True
        '
        'txtOrderSheetAgree
        '
        Me.txtOrderSheetAgree.Location = New System.Drawing.Point(0, -3)
        Me.txtOrderSheetAgree.Multiline = True
        Me.txtOrderSheetAgree.Name = "txtOrderSheetAgree"
        Me.txtOrderSheetAgree.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOrderSheetAgree.Size = New System.Drawing.Size(687, 255)
        Me.txtOrderSheetAgree.TabIndex = 0
        '
        'tabNohinshoShomei
        '
        Me.tabNohinshoShomei.Controls.Add(Me.txtOrderSheetSig)
        Me.tabNohinshoShomei.Location = New System.Drawing.Point(4, 25)
        Me.tabNohinshoShomei.Name = "tabNohinshoShomei"
        Me.tabNohinshoShomei.Padding = New System.Windows.Forms.Padding(3)
        Me.tabNohinshoShomei.Size = New System.Drawing.Size(687, 248)
        Me.tabNohinshoShomei.TabIndex = 1
        Me.tabNohinshoShomei.Text = "納品書署名"
        Me.tabNohinshoShomei.UseVisualStyleBackColor = True
        '
        'txtOrderSheetSig
        '
        Me.txtOrderSheetSig.Location = New System.Drawing.Point(0, 0)
        Me.txtOrderSheetSig.Multiline = True
        Me.txtOrderSheetSig.Name = "txtOrderSheetSig"
        Me.txtOrderSheetSig.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOrderSheetSig.Size = New System.Drawing.Size(687, 252)
        Me.txtOrderSheetSig.TabIndex = 1
        '
        'tabRyosyusyo
        '
        Me.tabRyosyusyo.Controls.Add(Me.txtRyosyusyo)
        Me.tabRyosyusyo.Location = New System.Drawing.Point(4, 25)
        Me.tabRyosyusyo.Name = "tabRyosyusyo"
        Me.tabRyosyusyo.Padding = New System.Windows.Forms.Padding(3)
        Me.tabRyosyusyo.Size = New System.Drawing.Size(687, 248)
        Me.tabRyosyusyo.TabIndex = 2
        Me.tabRyosyusyo.Text = "領収書・取引明細"
        Me.tabRyosyusyo.UseVisualStyleBackColor = True
        '
        'txtRyosyusyo
        '
        Me.txtRyosyusyo.Location = New System.Drawing.Point(0, 0)
        Me.txtRyosyusyo.Multiline = True
        Me.txtRyosyusyo.Name = "txtRyosyusyo"
        Me.txtRyosyusyo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtRyosyusyo.Size = New System.Drawing.Size(687, 252)
        Me.txtRyosyusyo.TabIndex = 1
        '
        'grpSheetSu
        '
        Me.grpSheetSu.Controls.Add(Me.rdb8Sheet)
        Me.grpSheetSu.Controls.Add(Me.rdbYuMailSheet)
        Me.grpSheetSu.Controls.Add(Me.rdb10Sheet)
        Me.grpSheetSu.Controls.Add(Me.rdb12Sheet)
        Me.grpSheetSu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpSheetSu.Location = New System.Drawing.Point(11, 157)
        Me.grpSheetSu.Name = "grpSheetSu"
        Me.grpSheetSu.Size = New System.Drawing.Size(309, 48)
        Me.grpSheetSu.TabIndex = 4
        Me.grpSheetSu.TabStop = False
        Me.grpSheetSu.Text = "ラベル"
        Me.grpSheetSu.Visible = False
        '
        'rdb8Sheet
        '
        Me.rdb8Sheet.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdb8Sheet.BackColor = System.Drawing.Color.Gainsboro
        Me.rdb8Sheet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdb8Sheet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdb8Sheet.Location = New System.Drawing.Point(14, 16)
        Me.rdb8Sheet.Name = "rdb8Sheet"
        Me.rdb8Sheet.Size = New System.Drawing.Size(64, 24)
        Me.rdb8Sheet.TabIndex = 4
        Me.rdb8Sheet.Text = "８枚"
        Me.rdb8Sheet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdb8Sheet.UseVisualStyleBackColor = False
        '
        'rdbYuMailSheet
        '
        Me.rdbYuMailSheet.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbYuMailSheet.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbYuMailSheet.Checked = True
        Me.rdbYuMailSheet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbYuMailSheet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbYuMailSheet.Location = New System.Drawing.Point(224, 16)
        Me.rdbYuMailSheet.Name = "rdbYuMailSheet"
        Me.rdbYuMailSheet.Size = New System.Drawing.Size(74, 24)
        Me.rdbYuMailSheet.TabIndex = 3
        Me.rdbYuMailSheet.TabStop = True
        Me.rdbYuMailSheet.Text = "ゆうメール"
        Me.rdbYuMailSheet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbYuMailSheet.UseVisualStyleBackColor = False
        '
        'rdb10Sheet
        '
        Me.rdb10Sheet.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdb10Sheet.BackColor = System.Drawing.Color.Gainsboro
        Me.rdb10Sheet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdb10Sheet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdb10Sheet.Location = New System.Drawing.Point(84, 16)
        Me.rdb10Sheet.Name = "rdb10Sheet"
        Me.rdb10Sheet.Size = New System.Drawing.Size(64, 24)
        Me.rdb10Sheet.TabIndex = 1
        Me.rdb10Sheet.Text = "１0枚"
        Me.rdb10Sheet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdb10Sheet.UseVisualStyleBackColor = False
        '
        'rdb12Sheet
        '
        Me.rdb12Sheet.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdb12Sheet.BackColor = System.Drawing.Color.Gainsboro
        Me.rdb12Sheet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdb12Sheet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdb12Sheet.Location = New System.Drawing.Point(153, 16)
        Me.rdb12Sheet.Name = "rdb12Sheet"
        Me.rdb12Sheet.Size = New System.Drawing.Size(64, 24)
        Me.rdb12Sheet.TabIndex = 2
        Me.rdb12Sheet.Text = "１２枚"
        Me.rdb12Sheet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdb12Sheet.UseVisualStyleBackColor = False
        '
        'rdbSeparatePrint
        '
        Me.rdbSeparatePrint.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbSeparatePrint.Location = New System.Drawing.Point(16, 40)
        Me.rdbSeparatePrint.Name = "rdbSeparatePrint"
        Me.rdbSeparatePrint.Size = New System.Drawing.Size(264, 24)
        Me.rdbSeparatePrint.TabIndex = 1
        Me.rdbSeparatePrint.Text = "宛名をラベルシートに印刷する"
        '
        'rdbOneSheetPrint
        '
        Me.rdbOneSheetPrint.Checked = True
        Me.rdbOneSheetPrint.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbOneSheetPrint.Location = New System.Drawing.Point(16, 16)
        Me.rdbOneSheetPrint.Name = "rdbOneSheetPrint"
        Me.rdbOneSheetPrint.Size = New System.Drawing.Size(352, 24)
        Me.rdbOneSheetPrint.TabIndex = 0
        Me.rdbOneSheetPrint.TabStop = True
        Me.rdbOneSheetPrint.Text = "宛名と納品書を１枚の用紙に印刷する"
        '
        'ckbSeparatePrint
        '
        Me.ckbSeparatePrint.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbSeparatePrint.Location = New System.Drawing.Point(16, 94)
        Me.ckbSeparatePrint.Name = "ckbSeparatePrint"
        Me.ckbSeparatePrint.Size = New System.Drawing.Size(304, 24)
        Me.ckbSeparatePrint.TabIndex = 2
        Me.ckbSeparatePrint.Text = "複数注文の場合、宛名ラベルを注文冊数分印刷する"
        '
        'tbpChgPrice1
        '
        Me.tbpChgPrice1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpChgPrice1.Controls.Add(Me.GroupBox6)
        Me.tbpChgPrice1.Controls.Add(Me.grpChgPrice1)
        Me.tbpChgPrice1.Location = New System.Drawing.Point(4, 23)
        Me.tbpChgPrice1.Name = "tbpChgPrice1"
        Me.tbpChgPrice1.Size = New System.Drawing.Size(728, 536)
        Me.tbpChgPrice1.TabIndex = 1
        Me.tbpChgPrice1.Text = "価格最適化１"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnSaveYobi1)
        Me.GroupBox6.Controls.Add(Me.btnLoadYobi1)
        Me.GroupBox6.Location = New System.Drawing.Point(626, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(97, 121)
        Me.GroupBox6.TabIndex = 5
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "予備エリア"
        Me.GroupBox6.Visible = False
        '
        'btnSaveYobi1
        '
        Me.btnSaveYobi1.Location = New System.Drawing.Point(10, 19)
        Me.btnSaveYobi1.Name = "btnSaveYobi1"
        Me.btnSaveYobi1.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveYobi1.TabIndex = 3
        Me.btnSaveYobi1.Text = "保存"
        Me.btnSaveYobi1.UseVisualStyleBackColor = True
        '
        'btnLoadYobi1
        '
        Me.btnLoadYobi1.Location = New System.Drawing.Point(10, 86)
        Me.btnLoadYobi1.Name = "btnLoadYobi1"
        Me.btnLoadYobi1.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadYobi1.TabIndex = 4
        Me.btnLoadYobi1.Text = "呼び出し"
        Me.btnLoadYobi1.UseVisualStyleBackColor = True
        '
        'grpChgPrice1
        '
        Me.grpChgPrice1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpChgPrice1.Controls.Add(Me.txtLowMarketPrice)
        Me.grpChgPrice1.Controls.Add(Me.Label102)
        Me.grpChgPrice1.Controls.Add(Me.cmbAmazonIgnore)
        Me.grpChgPrice1.Controls.Add(Me.Label94)
        Me.grpChgPrice1.Controls.Add(Me.Label103)
        Me.grpChgPrice1.Controls.Add(Me.txtSouryouVideo)
        Me.grpChgPrice1.Controls.Add(Me.Label88)
        Me.grpChgPrice1.Controls.Add(Me.Label89)
        Me.grpChgPrice1.Controls.Add(Me.txtSouryouDVD)
        Me.grpChgPrice1.Controls.Add(Me.Label86)
        Me.grpChgPrice1.Controls.Add(Me.Label87)
        Me.grpChgPrice1.Controls.Add(Me.txtSouryouMusic)
        Me.grpChgPrice1.Controls.Add(Me.Label84)
        Me.grpChgPrice1.Controls.Add(Me.Label85)
        Me.grpChgPrice1.Controls.Add(Me.txtSouryouBook)
        Me.grpChgPrice1.Controls.Add(Me.Label81)
        Me.grpChgPrice1.Controls.Add(Me.Label82)
        Me.grpChgPrice1.Controls.Add(Me.Label79)
        Me.grpChgPrice1.Controls.Add(Me.cmbHightEvaluationLimit)
        Me.grpChgPrice1.Controls.Add(Me.ckbHighUnderLimitNoIgnore)
        Me.grpChgPrice1.Controls.Add(Me.Label78)
        Me.grpChgPrice1.Controls.Add(Me.cmbLowRatingLimit)
        Me.grpChgPrice1.Controls.Add(Me.ckbIgnoreLowRating)
        Me.grpChgPrice1.Controls.Add(Me.chkRemoveUsed)
        Me.grpChgPrice1.Controls.Add(Me.chkNotFbaOnly)
        Me.grpChgPrice1.Controls.Add(Me.txtNotFBAOnly)
        Me.grpChgPrice1.Controls.Add(Me.Label41)
        Me.grpChgPrice1.Controls.Add(Me.ckbIgnoreBigShop)
        Me.grpChgPrice1.Controls.Add(Me.chkSinpinNotPriceChange)
        Me.grpChgPrice1.Controls.Add(Me.chkHoboSinpinNotPriceChange)
        Me.grpChgPrice1.Controls.Add(Me.txtUnderPriceSiire)
        Me.grpChgPrice1.Controls.Add(Me.chkUnderPriceSiire)
        Me.grpChgPrice1.Controls.Add(Me.Label16)
        Me.grpChgPrice1.Controls.Add(Me.chkFbaOnly)
        Me.grpChgPrice1.Controls.Add(Me.txtLimitRate)
        Me.grpChgPrice1.Controls.Add(Me.txtSouryouOther)
        Me.grpChgPrice1.Controls.Add(Me.Label36)
        Me.grpChgPrice1.Controls.Add(Me.Label37)
        Me.grpChgPrice1.Controls.Add(Me.txtUnderPrice)
        Me.grpChgPrice1.Controls.Add(Me.txtFBALowPrice)
        Me.grpChgPrice1.Controls.Add(Me.Label35)
        Me.grpChgPrice1.Controls.Add(Me.Label14)
        Me.grpChgPrice1.Controls.Add(Me.Label19)
        Me.grpChgPrice1.Controls.Add(Me.ckbSecandPriceChk)
        Me.grpChgPrice1.Controls.Add(Me.ckbIgnoreBeginne)
        Me.grpChgPrice1.Controls.Add(Me.lblLimitRate02)
        Me.grpChgPrice1.Controls.Add(Me.ckbLimitRate)
        Me.grpChgPrice1.Controls.Add(Me.Label11)
        Me.grpChgPrice1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpChgPrice1.Location = New System.Drawing.Point(8, 12)
        Me.grpChgPrice1.Name = "grpChgPrice1"
        Me.grpChgPrice1.Size = New System.Drawing.Size(612, 450)
        Me.grpChgPrice1.TabIndex = 0
        Me.grpChgPrice1.TabStop = False
        Me.grpChgPrice1.Text = "  [価格最適化制限事項]  "
        '
        'txtLowMarketPrice
        '
        Me.txtLowMarketPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLowMarketPrice.Location = New System.Drawing.Point(194, 46)
        Me.txtLowMarketPrice.Name = "txtLowMarketPrice"
        Me.txtLowMarketPrice.Size = New System.Drawing.Size(120, 22)
        Me.txtLowMarketPrice.TabIndex = 46
        Me.txtLowMarketPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label102
        '
        Me.Label102.BackColor = System.Drawing.Color.Transparent
        Me.Label102.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label102.ForeColor = System.Drawing.Color.Black
        Me.Label102.Location = New System.Drawing.Point(317, 45)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(24, 23)
        Me.Label102.TabIndex = 47
        Me.Label102.Text = "円"
        Me.Label102.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbAmazonIgnore
        '
        Me.cmbAmazonIgnore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAmazonIgnore.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbAmazonIgnore.Items.AddRange(New Object() {"除外しない", "除外する", "ランク上位なら除外"})
        Me.cmbAmazonIgnore.Location = New System.Drawing.Point(77, 402)
        Me.cmbAmazonIgnore.Name = "cmbAmazonIgnore"
        Me.cmbAmazonIgnore.Size = New System.Drawing.Size(160, 23)
        Me.cmbAmazonIgnore.TabIndex = 44
        '
        'Label94
        '
        Me.Label94.BackColor = System.Drawing.Color.Transparent
        Me.Label94.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label94.ForeColor = System.Drawing.Color.Black
        Me.Label94.Location = New System.Drawing.Point(16, 402)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(60, 23)
        Me.Label94.TabIndex = 43
        Me.Label94.Text = "アマゾンを"
        Me.Label94.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label103
        '
        Me.Label103.BackColor = System.Drawing.Color.Transparent
        Me.Label103.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label103.ForeColor = System.Drawing.Color.Black
        Me.Label103.Location = New System.Drawing.Point(18, 46)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(170, 23)
        Me.Label103.TabIndex = 45
        Me.Label103.Text = "マケプレプライム全体下限価格"
        Me.Label103.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSouryouVideo
        '
        Me.txtSouryouVideo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSouryouVideo.Location = New System.Drawing.Point(488, 74)
        Me.txtSouryouVideo.Name = "txtSouryouVideo"
        Me.txtSouryouVideo.Size = New System.Drawing.Size(47, 22)
        Me.txtSouryouVideo.TabIndex = 41
        Me.txtSouryouVideo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label88
        '
        Me.Label88.BackColor = System.Drawing.Color.Transparent
        Me.Label88.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label88.ForeColor = System.Drawing.Color.Black
        Me.Label88.Location = New System.Drawing.Point(421, 73)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(78, 23)
        Me.Label88.TabIndex = 40
        Me.Label88.Text = "VHSの送料"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label89
        '
        Me.Label89.BackColor = System.Drawing.Color.Transparent
        Me.Label89.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label89.ForeColor = System.Drawing.Color.Black
        Me.Label89.Location = New System.Drawing.Point(539, 73)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(24, 23)
        Me.Label89.TabIndex = 42
        Me.Label89.Text = "円"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSouryouDVD
        '
        Me.txtSouryouDVD.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSouryouDVD.Location = New System.Drawing.Point(345, 74)
        Me.txtSouryouDVD.Name = "txtSouryouDVD"
        Me.txtSouryouDVD.Size = New System.Drawing.Size(47, 22)
        Me.txtSouryouDVD.TabIndex = 38
        Me.txtSouryouDVD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label86
        '
        Me.Label86.BackColor = System.Drawing.Color.Transparent
        Me.Label86.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label86.ForeColor = System.Drawing.Color.Black
        Me.Label86.Location = New System.Drawing.Point(279, 73)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(78, 23)
        Me.Label86.TabIndex = 37
        Me.Label86.Text = "DVDの送料"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label87
        '
        Me.Label87.BackColor = System.Drawing.Color.Transparent
        Me.Label87.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label87.ForeColor = System.Drawing.Color.Black
        Me.Label87.Location = New System.Drawing.Point(392, 73)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(24, 23)
        Me.Label87.TabIndex = 39
        Me.Label87.Text = "円"
        Me.Label87.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSouryouMusic
        '
        Me.txtSouryouMusic.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSouryouMusic.Location = New System.Drawing.Point(205, 74)
        Me.txtSouryouMusic.Name = "txtSouryouMusic"
        Me.txtSouryouMusic.Size = New System.Drawing.Size(47, 22)
        Me.txtSouryouMusic.TabIndex = 35
        Me.txtSouryouMusic.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label84
        '
        Me.Label84.BackColor = System.Drawing.Color.Transparent
        Me.Label84.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label84.ForeColor = System.Drawing.Color.Black
        Me.Label84.Location = New System.Drawing.Point(145, 73)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(73, 23)
        Me.Label84.TabIndex = 34
        Me.Label84.Text = "CDの送料"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label85
        '
        Me.Label85.BackColor = System.Drawing.Color.Transparent
        Me.Label85.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label85.ForeColor = System.Drawing.Color.Black
        Me.Label85.Location = New System.Drawing.Point(252, 73)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(24, 23)
        Me.Label85.TabIndex = 36
        Me.Label85.Text = "円"
        Me.Label85.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSouryouBook
        '
        Me.txtSouryouBook.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSouryouBook.Location = New System.Drawing.Point(71, 74)
        Me.txtSouryouBook.Name = "txtSouryouBook"
        Me.txtSouryouBook.Size = New System.Drawing.Size(47, 22)
        Me.txtSouryouBook.TabIndex = 32
        Me.txtSouryouBook.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label81
        '
        Me.Label81.BackColor = System.Drawing.Color.Transparent
        Me.Label81.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label81.ForeColor = System.Drawing.Color.Black
        Me.Label81.Location = New System.Drawing.Point(15, 73)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(66, 23)
        Me.Label81.TabIndex = 31
        Me.Label81.Text = "本の送料"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label82
        '
        Me.Label82.BackColor = System.Drawing.Color.Transparent
        Me.Label82.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label82.ForeColor = System.Drawing.Color.Black
        Me.Label82.Location = New System.Drawing.Point(119, 73)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(24, 23)
        Me.Label82.TabIndex = 33
        Me.Label82.Text = "円"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label79
        '
        Me.Label79.BackColor = System.Drawing.Color.Transparent
        Me.Label79.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label79.ForeColor = System.Drawing.Color.Black
        Me.Label79.Location = New System.Drawing.Point(206, 172)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(176, 23)
        Me.Label79.TabIndex = 30
        Me.Label79.Text = "以上の大型店舗を無視"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbHightEvaluationLimit
        '
        Me.cmbHightEvaluationLimit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHightEvaluationLimit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbHightEvaluationLimit.Items.AddRange(New Object() {"100000", "200000", "300000", "400000", "500000", "600000", "700000", "800000", "900000", "1000000"})
        Me.cmbHightEvaluationLimit.Location = New System.Drawing.Point(81, 172)
        Me.cmbHightEvaluationLimit.Name = "cmbHightEvaluationLimit"
        Me.cmbHightEvaluationLimit.Size = New System.Drawing.Size(119, 23)
        Me.cmbHightEvaluationLimit.TabIndex = 29
        '
        'ckbHighUnderLimitNoIgnore
        '
        Me.ckbHighUnderLimitNoIgnore.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbHighUnderLimitNoIgnore.Location = New System.Drawing.Point(254, 122)
        Me.ckbHighUnderLimitNoIgnore.Name = "ckbHighUnderLimitNoIgnore"
        Me.ckbHighUnderLimitNoIgnore.Size = New System.Drawing.Size(324, 24)
        Me.ckbHighUnderLimitNoIgnore.TabIndex = 28
        Me.ckbHighUnderLimitNoIgnore.Text = "極端に安い価格がある場合、下限価格まで下げる"
        '
        'Label78
        '
        Me.Label78.BackColor = System.Drawing.Color.Transparent
        Me.Label78.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label78.ForeColor = System.Drawing.Color.Black
        Me.Label78.Location = New System.Drawing.Point(119, 199)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(140, 23)
        Me.Label78.TabIndex = 27
        Me.Label78.Text = "％未満の出品者を無視"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbLowRatingLimit
        '
        Me.cmbLowRatingLimit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLowRatingLimit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbLowRatingLimit.Items.AddRange(New Object() {"70", "80", "90", "95", "98"})
        Me.cmbLowRatingLimit.Location = New System.Drawing.Point(65, 200)
        Me.cmbLowRatingLimit.Name = "cmbLowRatingLimit"
        Me.cmbLowRatingLimit.Size = New System.Drawing.Size(51, 23)
        Me.cmbLowRatingLimit.TabIndex = 26
        '
        'ckbIgnoreLowRating
        '
        Me.ckbIgnoreLowRating.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbIgnoreLowRating.Location = New System.Drawing.Point(17, 199)
        Me.ckbIgnoreLowRating.Name = "ckbIgnoreLowRating"
        Me.ckbIgnoreLowRating.Size = New System.Drawing.Size(56, 24)
        Me.ckbIgnoreLowRating.TabIndex = 25
        Me.ckbIgnoreLowRating.Text = "評価"
        '
        'chkRemoveUsed
        '
        Me.chkRemoveUsed.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkRemoveUsed.Location = New System.Drawing.Point(17, 372)
        Me.chkRemoveUsed.Name = "chkRemoveUsed"
        Me.chkRemoveUsed.Size = New System.Drawing.Size(272, 24)
        Me.chkRemoveUsed.TabIndex = 24
        Me.chkRemoveUsed.Text = "コレクター商品なら、中古の他出品を除外する"
        '
        'chkNotFbaOnly
        '
        Me.chkNotFbaOnly.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkNotFbaOnly.Location = New System.Drawing.Point(34, 300)
        Me.chkNotFbaOnly.Name = "chkNotFbaOnly"
        Me.chkNotFbaOnly.Size = New System.Drawing.Size(319, 24)
        Me.chkNotFbaOnly.TabIndex = 19
        Me.chkNotFbaOnly.Text = "他者FBA出品が無い場合は、他者自己発送最安値から"
        '
        'txtNotFBAOnly
        '
        Me.txtNotFBAOnly.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNotFBAOnly.Location = New System.Drawing.Point(359, 300)
        Me.txtNotFBAOnly.Name = "txtNotFBAOnly"
        Me.txtNotFBAOnly.Size = New System.Drawing.Size(85, 22)
        Me.txtNotFBAOnly.TabIndex = 20
        Me.txtNotFBAOnly.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Black
        Me.Label41.Location = New System.Drawing.Point(450, 300)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(95, 23)
        Me.Label41.TabIndex = 21
        Me.Label41.Text = "％値上げする"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbIgnoreBigShop
        '
        Me.ckbIgnoreBigShop.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbIgnoreBigShop.Location = New System.Drawing.Point(17, 172)
        Me.ckbIgnoreBigShop.Name = "ckbIgnoreBigShop"
        Me.ckbIgnoreBigShop.Size = New System.Drawing.Size(231, 24)
        Me.ckbIgnoreBigShop.TabIndex = 11
        Me.ckbIgnoreBigShop.Text = "評価数"
        '
        'chkSinpinNotPriceChange
        '
        Me.chkSinpinNotPriceChange.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSinpinNotPriceChange.Location = New System.Drawing.Point(17, 325)
        Me.chkSinpinNotPriceChange.Name = "chkSinpinNotPriceChange"
        Me.chkSinpinNotPriceChange.Size = New System.Drawing.Size(208, 24)
        Me.chkSinpinNotPriceChange.TabIndex = 22
        Me.chkSinpinNotPriceChange.Text = "新品は価格最適化しない"
        '
        'chkHoboSinpinNotPriceChange
        '
        Me.chkHoboSinpinNotPriceChange.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkHoboSinpinNotPriceChange.Location = New System.Drawing.Point(17, 349)
        Me.chkHoboSinpinNotPriceChange.Name = "chkHoboSinpinNotPriceChange"
        Me.chkHoboSinpinNotPriceChange.Size = New System.Drawing.Size(272, 24)
        Me.chkHoboSinpinNotPriceChange.TabIndex = 23
        Me.chkHoboSinpinNotPriceChange.Text = "ほぼ新品は価格最適化しない"
        '
        'txtUnderPriceSiire
        '
        Me.txtUnderPriceSiire.Enabled = False
        Me.txtUnderPriceSiire.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUnderPriceSiire.Location = New System.Drawing.Point(128, 254)
        Me.txtUnderPriceSiire.Name = "txtUnderPriceSiire"
        Me.txtUnderPriceSiire.Size = New System.Drawing.Size(120, 22)
        Me.txtUnderPriceSiire.TabIndex = 16
        Me.txtUnderPriceSiire.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkUnderPriceSiire
        '
        Me.chkUnderPriceSiire.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUnderPriceSiire.Location = New System.Drawing.Point(17, 254)
        Me.chkUnderPriceSiire.Name = "chkUnderPriceSiire"
        Me.chkUnderPriceSiire.Size = New System.Drawing.Size(131, 24)
        Me.chkUnderPriceSiire.TabIndex = 15
        Me.chkUnderPriceSiire.Text = "仕入れ価格から、"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(252, 254)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(331, 23)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "円以上下げない(マイナスは値上げ)"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkFbaOnly
        '
        Me.chkFbaOnly.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkFbaOnly.Location = New System.Drawing.Point(17, 279)
        Me.chkFbaOnly.Name = "chkFbaOnly"
        Me.chkFbaOnly.Size = New System.Drawing.Size(336, 24)
        Me.chkFbaOnly.TabIndex = 18
        Me.chkFbaOnly.Text = "FBA出品は、できるだけ他者FBA出品のみを対象とする"
        '
        'txtLimitRate
        '
        Me.txtLimitRate.Enabled = False
        Me.txtLimitRate.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimitRate.Location = New System.Drawing.Point(103, 228)
        Me.txtLimitRate.Name = "txtLimitRate"
        Me.txtLimitRate.Size = New System.Drawing.Size(112, 22)
        Me.txtLimitRate.TabIndex = 13
        Me.txtLimitRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSouryouOther
        '
        Me.txtSouryouOther.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSouryouOther.Location = New System.Drawing.Point(415, 100)
        Me.txtSouryouOther.Name = "txtSouryouOther"
        Me.txtSouryouOther.Size = New System.Drawing.Size(120, 22)
        Me.txtSouryouOther.TabIndex = 7
        Me.txtSouryouOther.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.Black
        Me.Label36.Location = New System.Drawing.Point(17, 97)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(400, 23)
        Me.Label36.TabIndex = 6
        Me.Label36.Text = "メディア(Book/Music/DVD/Video)以外の自己配送料既定値（関東地方）"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.Black
        Me.Label37.Location = New System.Drawing.Point(539, 100)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(24, 23)
        Me.Label37.TabIndex = 8
        Me.Label37.Text = "円"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUnderPrice
        '
        Me.txtUnderPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUnderPrice.Location = New System.Drawing.Point(194, 21)
        Me.txtUnderPrice.Name = "txtUnderPrice"
        Me.txtUnderPrice.Size = New System.Drawing.Size(120, 22)
        Me.txtUnderPrice.TabIndex = 1
        Me.txtUnderPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFBALowPrice
        '
        Me.txtFBALowPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFBALowPrice.Location = New System.Drawing.Point(458, 20)
        Me.txtFBALowPrice.Name = "txtFBALowPrice"
        Me.txtFBALowPrice.Size = New System.Drawing.Size(120, 22)
        Me.txtFBALowPrice.TabIndex = 4
        Me.txtFBALowPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.Black
        Me.Label35.Location = New System.Drawing.Point(348, 19)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(133, 23)
        Me.Label35.TabIndex = 3
        Me.Label35.Text = "FBA全体下限価格"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(582, 21)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 23)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "円"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(317, 21)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(24, 23)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "円"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbSecandPriceChk
        '
        Me.ckbSecandPriceChk.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbSecandPriceChk.Location = New System.Drawing.Point(17, 122)
        Me.ckbSecandPriceChk.Name = "ckbSecandPriceChk"
        Me.ckbSecandPriceChk.Size = New System.Drawing.Size(208, 24)
        Me.ckbSecandPriceChk.TabIndex = 9
        Me.ckbSecandPriceChk.Text = "極端な価格の出品は無視"
        '
        'ckbIgnoreBeginne
        '
        Me.ckbIgnoreBeginne.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbIgnoreBeginne.Location = New System.Drawing.Point(17, 147)
        Me.ckbIgnoreBeginne.Name = "ckbIgnoreBeginne"
        Me.ckbIgnoreBeginne.Size = New System.Drawing.Size(272, 24)
        Me.ckbIgnoreBeginne.TabIndex = 10
        Me.ckbIgnoreBeginne.Text = "評価数１０未満の出品者（初心者）は無視"
        '
        'lblLimitRate02
        '
        Me.lblLimitRate02.BackColor = System.Drawing.Color.Transparent
        Me.lblLimitRate02.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitRate02.ForeColor = System.Drawing.Color.Black
        Me.lblLimitRate02.Location = New System.Drawing.Point(221, 227)
        Me.lblLimitRate02.Name = "lblLimitRate02"
        Me.lblLimitRate02.Size = New System.Drawing.Size(176, 23)
        Me.lblLimitRate02.TabIndex = 14
        Me.lblLimitRate02.Text = "％以上は、値下げしない"
        Me.lblLimitRate02.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbLimitRate
        '
        Me.ckbLimitRate.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbLimitRate.Location = New System.Drawing.Point(17, 228)
        Me.ckbLimitRate.Name = "ckbLimitRate"
        Me.ckbLimitRate.Size = New System.Drawing.Size(104, 24)
        Me.ckbLimitRate.TabIndex = 12
        Me.ckbLimitRate.Text = "現在価格の"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(18, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(146, 23)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "自己発送全体下限価格"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbpChgPrice2
        '
        Me.tbpChgPrice2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpChgPrice2.Controls.Add(Me.GroupBox7)
        Me.tbpChgPrice2.Controls.Add(Me.grpChgPrice2)
        Me.tbpChgPrice2.Controls.Add(Me.grpStockJudgment)
        Me.tbpChgPrice2.Location = New System.Drawing.Point(4, 23)
        Me.tbpChgPrice2.Name = "tbpChgPrice2"
        Me.tbpChgPrice2.Size = New System.Drawing.Size(728, 536)
        Me.tbpChgPrice2.TabIndex = 2
        Me.tbpChgPrice2.Text = "価格最適化２"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.btnSaveYobi2)
        Me.GroupBox7.Controls.Add(Me.btnLoadYobi2)
        Me.GroupBox7.Location = New System.Drawing.Point(626, 12)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(97, 121)
        Me.GroupBox7.TabIndex = 6
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "予備エリア"
        Me.GroupBox7.Visible = False
        '
        'btnSaveYobi2
        '
        Me.btnSaveYobi2.Location = New System.Drawing.Point(10, 19)
        Me.btnSaveYobi2.Name = "btnSaveYobi2"
        Me.btnSaveYobi2.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveYobi2.TabIndex = 3
        Me.btnSaveYobi2.Text = "保存"
        Me.btnSaveYobi2.UseVisualStyleBackColor = True
        '
        'btnLoadYobi2
        '
        Me.btnLoadYobi2.Location = New System.Drawing.Point(10, 86)
        Me.btnLoadYobi2.Name = "btnLoadYobi2"
        Me.btnLoadYobi2.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadYobi2.TabIndex = 4
        Me.btnLoadYobi2.Text = "呼び出し"
        Me.btnLoadYobi2.UseVisualStyleBackColor = True
        '
        'grpChgPrice2
        '
        Me.grpChgPrice2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpChgPrice2.Controls.Add(Me.Label46)
        Me.grpChgPrice2.Controls.Add(Me.Label47)
        Me.grpChgPrice2.Controls.Add(Me.Label48)
        Me.grpChgPrice2.Controls.Add(Me.Label49)
        Me.grpChgPrice2.Controls.Add(Me.Label50)
    End Sub

End Class
End Namespace
