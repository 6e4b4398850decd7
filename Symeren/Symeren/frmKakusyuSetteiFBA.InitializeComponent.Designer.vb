Namespace Symeren
Partial Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tbcEnvironment = New System.Windows.Forms.TabControl()
        Me.tbpMail1 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtShippingMailTitle = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtOrderMailTitle = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.grpMailRecive = New System.Windows.Forms.GroupBox()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.cmbRegular1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbAutoSend = New System.Windows.Forms.ComboBox()
        Me.chbRegular3 = New System.Windows.Forms.CheckBox()
        Me.ckbAutoSet = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chbRegular2 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chbRegular1 = New System.Windows.Forms.CheckBox()
        Me.lblRegular = New System.Windows.Forms.Label()
        Me.txtRegular = New System.Windows.Forms.TextBox()
        Me.chbRegular = New System.Windows.Forms.CheckBox()
        Me.cmbRegular2 = New System.Windows.Forms.ComboBox()
        Me.cmbRegular3 = New System.Windows.Forms.ComboBox()
        Me.grbAMPLogon = New System.Windows.Forms.GroupBox()
        Me.chkSPAPI = New System.Windows.Forms.CheckBox()
        Me.btnSPAPITest = New System.Windows.Forms.Button()
        Me.txtRefreshToken = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.txtPasswordID = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbTeikiReport = New System.Windows.Forms.ComboBox()
        Me.btnTeikiReport = New System.Windows.Forms.Button()
        Me.chkTeikiReport = New System.Windows.Forms.CheckBox()
        Me.btnMWSTest = New System.Windows.Forms.Button()
        Me.chkMWS = New System.Windows.Forms.CheckBox()
        Me.btnSellerIDTest = New System.Windows.Forms.Button()
        Me.txtSellerID = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.grpSigneture = New System.Windows.Forms.GroupBox()
        Me.txtSigName = New System.Windows.Forms.TextBox()
        Me.tbpMail2 = New System.Windows.Forms.TabPage()
        Me.grpDeliveryAttention = New System.Windows.Forms.GroupBox()
        Me.cmbShipCompany = New System.Windows.Forms.ComboBox()
        Me.lblShipCompany = New System.Windows.Forms.Label()
        Me.txtShipMethod = New System.Windows.Forms.TextBox()
        Me.lblShipMethod = New System.Windows.Forms.Label()
        Me.ckbDeliveryAuto = New System.Windows.Forms.CheckBox()
        Me.tbpDelivCompGreet = New System.Windows.Forms.TabControl()
        Me.tbpYamato = New System.Windows.Forms.TabPage()
        Me.txtYamato = New System.Windows.Forms.TextBox()
        Me.tbpSashi = New System.Windows.Forms.TabPage()
        Me.txtSash = New System.Windows.Forms.TextBox()
        Me.tbpYupack = New System.Windows.Forms.TabPage()
        Me.txtYuPack = New System.Windows.Forms.TextBox()
        Me.tbpSagawa = New System.Windows.Forms.TabPage()
        Me.txtSagawa = New System.Windows.Forms.TextBox()
        Me.tbp500 = New System.Windows.Forms.TabPage()
        Me.txt500 = New System.Windows.Forms.TextBox()
        Me.tbpClickPost = New System.Windows.Forms.TabPage()
        Me.txtClickPost = New System.Windows.Forms.TextBox()
        Me.tbpYupacket = New System.Windows.Forms.TabPage()
        Me.txtYuPacket = New System.Windows.Forms.TextBox()
        Me.tbpOther1 = New System.Windows.Forms.TabPage()
        Me.txtOther1 = New System.Windows.Forms.TextBox()
        Me.tbpOther2 = New System.Windows.Forms.TabPage()
        Me.txtOther2 = New System.Windows.Forms.TextBox()
        Me.tbpOther3 = New System.Windows.Forms.TabPage()
        Me.txtOther3 = New System.Windows.Forms.TextBox()
        Me.lblDelivCompGreet = New System.Windows.Forms.Label()
        Me.lblDelivAttenGreet = New System.Windows.Forms.Label()
        Me.txtDeliveryGreeting = New System.Windows.Forms.TextBox()
        Me.grpOrderConfirm = New System.Windows.Forms.GroupBox()
        Me.lblOConfGreet1 = New System.Windows.Forms.Label()
        Me.txtOConfGreet1 = New System.Windows.Forms.TextBox()
        Me.tbpOrderSheet = New System.Windows.Forms.TabPage()
        Me.grpOrderSheet = New System.Windows.Forms.GroupBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.nmcPickingTanaWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.cmbPickingIndex = New System.Windows.Forms.ComboBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.ckbPhonePrint = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cmbNohinsyoType = New System.Windows.Forms.ComboBox()
        Me.cmbNohinsyoSize = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.chkRyosyusyo = New System.Windows.Forms.CheckBox()
        Me.TabNohin = New System.Windows.Forms.TabControl()
        Me.tabNohinsho = New System.Windows.Forms.TabPage()
        Me.txtNohinsho = New System.Windows.Forms.TextBox()
        Me.tabNohinshoAisatu = New System.Windows.Forms.TabPage()
        Me.txtOrderSheetAgree = New System.Windows.Forms.TextBox()
        Me.tabNohinshoShomei = New System.Windows.Forms.TabPage()
        Me.txtOrderSheetSig = New System.Windows.Forms.TextBox()
        Me.tabRyosyusyo = New System.Windows.Forms.TabPage()
        Me.txtRyosyusyo = New System.Windows.Forms.TextBox()
        Me.grpSheetSu = New System.Windows.Forms.GroupBox()
        Me.rdb8Sheet = New System.Windows.Forms.RadioButton()
        Me.rdbYuMailSheet = New System.Windows.Forms.RadioButton()
        Me.rdb10Sheet = New System.Windows.Forms.RadioButton()
        Me.rdb12Sheet = New System.Windows.Forms.RadioButton()
        Me.rdbSeparatePrint = New System.Windows.Forms.RadioButton()
        Me.rdbOneSheetPrint = New System.Windows.Forms.RadioButton()
        Me.ckbSeparatePrint = New System.Windows.Forms.CheckBox()
        Me.tbpChgPrice1 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnSaveYobi1 = New System.Windows.Forms.Button()
        Me.btnLoadYobi1 = New System.Windows.Forms.Button()
        Me.grpChgPrice1 = New System.Windows.Forms.GroupBox()
        Me.txtLowMarketPrice = New System.Windows.Forms.TextBox()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.cmbAmazonIgnore = New System.Windows.Forms.ComboBox()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.txtSouryouVideo = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.txtSouryouDVD = New System.Windows.Forms.TextBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.txtSouryouMusic = New System.Windows.Forms.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.txtSouryouBook = New System.Windows.Forms.TextBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.cmbHightEvaluationLimit = New System.Windows.Forms.ComboBox()
        Me.ckbHighUnderLimitNoIgnore = New System.Windows.Forms.CheckBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.cmbLowRatingLimit = New System.Windows.Forms.ComboBox()
        Me.ckbIgnoreLowRating = New System.Windows.Forms.CheckBox()
        Me.chkRemoveUsed = New System.Windows.Forms.CheckBox()
        Me.chkNotFbaOnly = New System.Windows.Forms.CheckBox()
        Me.txtNotFBAOnly = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.ckbIgnoreBigShop = New System.Windows.Forms.CheckBox()
        Me.chkSinpinNotPriceChange = New System.Windows.Forms.CheckBox()
        Me.chkHoboSinpinNotPriceChange = New System.Windows.Forms.CheckBox()
        Me.txtUnderPriceSiire = New System.Windows.Forms.TextBox()
        Me.chkUnderPriceSiire = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkFbaOnly = New System.Windows.Forms.CheckBox()
        Me.txtLimitRate = New System.Windows.Forms.TextBox()
        Me.txtSouryouOther = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtUnderPrice = New System.Windows.Forms.TextBox()
        Me.txtFBALowPrice = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ckbSecandPriceChk = New System.Windows.Forms.CheckBox()
        Me.ckbIgnoreBeginne = New System.Windows.Forms.CheckBox()
        Me.lblLimitRate02 = New System.Windows.Forms.Label()
        Me.ckbLimitRate = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tbpChgPrice2 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btnSaveYobi2 = New System.Windows.Forms.Button()
        Me.btnLoadYobi2 = New System.Windows.Forms.Button()
        Me.grpChgPrice2 = New System.Windows.Forms.GroupBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtCollectNew = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.txtUsedNew = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.cmbOnlyOnePrice = New System.Windows.Forms.ComboBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.txtReSell = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.txtCollectFunny = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtCollectGood = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtCollectVeryGood = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.txtNew = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txtUsedFunny = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.txtUsedGood = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.txtUsedVeryGood = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.grpStockJudgment = New System.Windows.Forms.GroupBox()
        Me.rdbStockJudg4 = New System.Windows.Forms.RadioButton()
        Me.rdbStockJudg5 = New System.Windows.Forms.RadioButton()
        Me.rdbStockJudg3 = New System.Windows.Forms.RadioButton()
        Me.rdbStockJudg2 = New System.Windows.Forms.RadioButton()
        Me.rdbStockJudg1 = New System.Windows.Forms.RadioButton()
        Me.lblStockJudgment = New System.Windows.Forms.Label()
        Me.rdbStockJudg6 = New System.Windows.Forms.RadioButton()
        Me.tbpChgPrice3 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.btnSaveYobi3 = New System.Windows.Forms.Button()
        Me.btnLoadYobi3 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.cmbDeadlineMonthCompetitivePricing = New System.Windows.Forms.ComboBox()
        Me.chkDownConditionOnly = New System.Windows.Forms.CheckBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.cmbKaYen = New System.Windows.Forms.ComboBox()
        Me.cmbUpConditionOnlyPercent = New System.Windows.Forms.ComboBox()
        Me.cmbP = New System.Windows.Forms.ComboBox()
        Me.cmbEn = New System.Windows.Forms.ComboBox()
        Me.cmbCondition2 = New System.Windows.Forms.ComboBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chkUpConditionOnly = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkKaPercent = New System.Windows.Forms.CheckBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.rdbMatchGood = New System.Windows.Forms.RadioButton()
        Me.cmbExhibitMonth = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.chkKaYen = New System.Windows.Forms.CheckBox()
        Me.rdbMatchVeryGood = New System.Windows.Forms.RadioButton()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.chkOffEn = New System.Windows.Forms.CheckBox()
        Me.rdbMatchCondition = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkOffP = New System.Windows.Forms.CheckBox()
        Me.rdbMatchTyukoSinpin = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbpChgPrice4 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.cmbBoosterLevel = New System.Windows.Forms.ComboBox()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.btnSaveYobi4 = New System.Windows.Forms.Button()
        Me.btnLoadYobi4 = New System.Windows.Forms.Button()
        Me.grpChgPrice3 = New System.Windows.Forms.GroupBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cmbCartNewPercent = New System.Windows.Forms.ComboBox()
        Me.chkCartNewPercent = New System.Windows.Forms.CheckBox()
        Me.cmbCartNewYen = New System.Windows.Forms.ComboBox()
        Me.chkCartNewYen = New System.Windows.Forms.CheckBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.cmbAmazonCartPercent = New System.Windows.Forms.ComboBox()
        Me.chkAmazonCartPercent = New System.Windows.Forms.CheckBox()
        Me.cmbAmazonCartYen = New System.Windows.Forms.ComboBox()
        Me.chkAmazonCartYen = New System.Windows.Forms.CheckBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cmbUsedCartPercent = New System.Windows.Forms.ComboBox()
        Me.cmbUsedCartYen = New System.Windows.Forms.ComboBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.chkUsedCartPercent = New System.Windows.Forms.CheckBox()
        Me.chkUsedCartYen = New System.Windows.Forms.CheckBox()
        Me.chkCartNotPriceChange = New System.Windows.Forms.CheckBox()
        Me.tbpChgPrice5 = New System.Windows.Forms.TabPage()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.DtGrid_ShipGroup = New System.Windows.Forms.DataGridView()
        Me.tbpEtc = New System.Windows.Forms.TabPage()
        Me.grpMailInfo = New System.Windows.Forms.GroupBox()
        Me.chkPopUseSsl = New System.Windows.Forms.CheckBox()
        Me.chkSmtpUseSsl = New System.Windows.Forms.CheckBox()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.txtPopPort = New System.Windows.Forms.TextBox()
        Me.txtPassWd = New System.Windows.Forms.MaskedTextBox()
        Me.btnKSend = New System.Windows.Forms.Button()
        Me.txtSMTPPort = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtKeitaiMailAddress = New System.Windows.Forms.TextBox()
        Me.BtnSMTPAuth = New System.Windows.Forms.Button()
        Me.ckbSendKeitai = New System.Windows.Forms.CheckBox()
        Me.cmbSend = New System.Windows.Forms.ComboBox()
        Me.txtMailAddress = New System.Windows.Forms.TextBox()
        Me.lblMailAddress = New System.Windows.Forms.Label()
        Me.txtPOPServer = New System.Windows.Forms.TextBox()
        Me.lblPOPServer = New System.Windows.Forms.Label()
        Me.txtSMTPServer = New System.Windows.Forms.TextBox()
        Me.lblSMTPServer = New System.Windows.Forms.Label()
        Me.lblPassWd = New System.Windows.Forms.Label()
        Me.txtAccount = New System.Windows.Forms.TextBox()
        Me.lblAccount = New System.Windows.Forms.Label()
        Me.grbGoodsSet = New System.Windows.Forms.GroupBox()
        Me.btnShipGroupClear = New System.Windows.Forms.Button()
        Me.cmbShipGroup = New System.Windows.Forms.ComboBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.cmbSupplierDeclaredDGHZRegulation = New System.Windows.Forms.ComboBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.ckbDangerousFeed = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkCod = New System.Windows.Forms.CheckBox()
        Me.chkCvs = New System.Windows.Forms.CheckBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtLowPrince = New System.Windows.Forms.TextBox()
        Me.lblLowPrince = New System.Windows.Forms.Label()
        Me.lblCondition = New System.Windows.Forms.Label()
        Me.cmbCondition = New System.Windows.Forms.ComboBox()
        Me.cmbOverSeaDeliv = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbSKU = New System.Windows.Forms.ComboBox()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.ckbComment = New System.Windows.Forms.CheckBox()
        Me.ckbSKU = New System.Windows.Forms.CheckBox()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.lblReadBar = New System.Windows.Forms.Label()
        Me.tbcEnvironment.SuspendLayout()
        Me.tbpMail1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpMailRecive.SuspendLayout()
        Me.grbAMPLogon.SuspendLayout()
        Me.grpSigneture.SuspendLayout()
        Me.tbpMail2.SuspendLayout()
        Me.grpDeliveryAttention.SuspendLayout()
        Me.tbpDelivCompGreet.SuspendLayout()
        Me.tbpYamato.SuspendLayout()
        Me.tbpSashi.SuspendLayout()
        Me.tbpYupack.SuspendLayout()
        Me.tbpSagawa.SuspendLayout()
        Me.tbp500.SuspendLayout()
        Me.tbpClickPost.SuspendLayout()
        Me.tbpYupacket.SuspendLayout()
        Me.tbpOther1.SuspendLayout()
        Me.tbpOther2.SuspendLayout()
        Me.tbpOther3.SuspendLayout()
        Me.grpOrderConfirm.SuspendLayout()
        Me.tbpOrderSheet.SuspendLayout()
        Me.grpOrderSheet.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.nmcPickingTanaWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.TabNohin.SuspendLayout()
        Me.tabNohinsho.SuspendLayout()
        Me.tabNohinshoAisatu.SuspendLayout()
        Me.tabNohinshoShomei.SuspendLayout()
        Me.tabRyosyusyo.SuspendLayout()
        Me.grpSheetSu.SuspendLayout()
        Me.tbpChgPrice1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.grpChgPrice1.SuspendLayout()
        Me.tbpChgPrice2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.grpChgPrice2.SuspendLayout()
        Me.grpStockJudgment.SuspendLayout()
        Me.tbpChgPrice3.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbpChgPrice4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.grpChgPrice3.SuspendLayout()
        Me.tbpChgPrice5.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.DtGrid_ShipGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpEtc.SuspendLayout()
        Me.grpMailInfo.SuspendLayout()
        Me.grbGoodsSet.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcEnvironment
        '
        Me.tbcEnvironment.Controls.Add(Me.tbpMail1)
        Me.tbcEnvironment.Controls.Add(Me.tbpMail2)
        Me.tbcEnvironment.Controls.Add(Me.tbpOrderSheet)
        Me.tbcEnvironment.Controls.Add(Me.tbpChgPrice1)
        Me.tbcEnvironment.Controls.Add(Me.tbpChgPrice2)
        Me.tbcEnvironment.Controls.Add(Me.tbpChgPrice3)
        Me.tbcEnvironment.Controls.Add(Me.tbpChgPrice4)
        Me.tbcEnvironment.Controls.Add(Me.tbpChgPrice5)
        Me.tbcEnvironment.Controls.Add(Me.tbpEtc)
        Me.tbcEnvironment.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbcEnvironment.Location = New System.Drawing.Point(0, 0)
        Me.tbcEnvironment.Name = "tbcEnvironment"
        Me.tbcEnvironment.SelectedIndex = 0
        Me.tbcEnvironment.Size = New System.Drawing.Size(736, 563)
        Me.tbcEnvironment.TabIndex = 0
        '
        'tbpMail1
        '
        Me.tbpMail1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpMail1.Controls.Add(Me.GroupBox2)
        Me.tbpMail1.Controls.Add(Me.grpMailRecive)
        Me.tbpMail1.Controls.Add(Me.grbAMPLogon)
        Me.tbpMail1.Controls.Add(Me.grpSigneture)
        Me.tbpMail1.Location = New System.Drawing.Point(4, 23)
        Me.tbpMail1.Name = "tbpMail1"
        Me.tbpMail1.Size = New System.Drawing.Size(728, 536)
        Me.tbpMail1.TabIndex = 0
        Me.tbpMail1.Text = "受注関係１"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.GroupBox2.Controls.Add(Me.txtShippingMailTitle)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtOrderMailTitle)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(10, 296)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(710, 75)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "  [送信メールタイトル]  "
        '
        'txtShippingMailTitle
        '
        Me.txtShippingMailTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShippingMailTitle.Location = New System.Drawing.Point(113, 41)
        Me.txtShippingMailTitle.Name = "txtShippingMailTitle"
        Me.txtShippingMailTitle.Size = New System.Drawing.Size(591, 22)
        Me.txtShippingMailTitle.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(6, 44)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(101, 15)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "発送連絡メール"
        '
        'txtOrderMailTitle
        '
        Me.txtOrderMailTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrderMailTitle.Location = New System.Drawing.Point(113, 18)
        Me.txtOrderMailTitle.Name = "txtOrderMailTitle"
        Me.txtOrderMailTitle.Size = New System.Drawing.Size(591, 22)
        Me.txtOrderMailTitle.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(6, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 15)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "受注連絡メール"
        '
        'grpMailRecive
        '
        Me.grpMailRecive.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpMailRecive.Controls.Add(Me.lblWarning)
        Me.grpMailRecive.Controls.Add(Me.cmbRegular1)
        Me.grpMailRecive.Controls.Add(Me.Label4)
        Me.grpMailRecive.Controls.Add(Me.cmbAutoSend)
        Me.grpMailRecive.Controls.Add(Me.chbRegular3)
        Me.grpMailRecive.Controls.Add(Me.ckbAutoSet)
        Me.grpMailRecive.Controls.Add(Me.Label3)
        Me.grpMailRecive.Controls.Add(Me.chbRegular2)
        Me.grpMailRecive.Controls.Add(Me.Label2)
        Me.grpMailRecive.Controls.Add(Me.chbRegular1)
        Me.grpMailRecive.Controls.Add(Me.lblRegular)
        Me.grpMailRecive.Controls.Add(Me.txtRegular)
        Me.grpMailRecive.Controls.Add(Me.chbRegular)
        Me.grpMailRecive.Controls.Add(Me.cmbRegular2)
        Me.grpMailRecive.Controls.Add(Me.cmbRegular3)
        Me.grpMailRecive.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpMailRecive.Location = New System.Drawing.Point(10, 162)
        Me.grpMailRecive.Name = "grpMailRecive"
        Me.grpMailRecive.Size = New System.Drawing.Size(710, 119)
        Me.grpMailRecive.TabIndex = 1
        Me.grpMailRecive.TabStop = False
        Me.grpMailRecive.Text = "  [自動受注]  "
        '
        'lblWarning
        '
        Me.lblWarning.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(304, 77)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(326, 34)
        Me.lblWarning.TabIndex = 29
        Me.lblWarning.Text = "定期チェックの間隔が30分未満に設定されていますが、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "定期レポートの作成間隔が2時間以上のため無意味です。"
        Me.lblWarning.Visible = False
        '
        'cmbRegular1
        '
        Me.cmbRegular1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRegular1.Enabled = False
        Me.cmbRegular1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbRegular1.Items.AddRange(New Object() {"0:00", "1:00", "2:00", "3:00", "4:00", "5:00", "6:00", "7:00", "8:00", "9:00", "10:00", "11:00", "12:00", "13:00", "14:00", "15:00", "16:00", "17:00", "18:00", "19:00", "20:00", "21:00", "22:00", "23:00"})
        Me.cmbRegular1.Location = New System.Drawing.Point(122, 42)
        Me.cmbRegular1.Name = "cmbRegular1"
        Me.cmbRegular1.Size = New System.Drawing.Size(121, 23)
        Me.cmbRegular1.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(250, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 23)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "時"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbAutoSend
        '
        Me.cmbAutoSend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAutoSend.Enabled = False
        Me.cmbAutoSend.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbAutoSend.Items.AddRange(New Object() {"１．受注 --> ２．納品書印刷 --> ３．受注メール送信", "１．受注 --> ２．納品書印刷", "１．受注 --> ２．受注メール送信"})
        Me.cmbAutoSend.Location = New System.Drawing.Point(306, 45)
        Me.cmbAutoSend.Name = "cmbAutoSend"
        Me.cmbAutoSend.Size = New System.Drawing.Size(398, 23)
        Me.cmbAutoSend.TabIndex = 9
        '
        'chbRegular3
        '
        Me.chbRegular3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chbRegular3.Location = New System.Drawing.Point(8, 92)
        Me.chbRegular3.Name = "chbRegular3"
        Me.chbRegular3.Size = New System.Drawing.Size(108, 24)
        Me.chbRegular3.TabIndex = 6
        Me.chbRegular3.Text = "定時チェック　３"
        '
        'ckbAutoSet
        '
        Me.ckbAutoSet.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbAutoSet.Location = New System.Drawing.Point(307, 18)
        Me.ckbAutoSet.Name = "ckbAutoSet"
        Me.ckbAutoSet.Size = New System.Drawing.Size(144, 24)
        Me.ckbAutoSet.TabIndex = 8
        Me.ckbAutoSet.Text = "自動処理内容設定"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(250, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 23)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "時"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbRegular2
        '
        Me.chbRegular2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chbRegular2.Location = New System.Drawing.Point(8, 67)
        Me.chbRegular2.Name = "chbRegular2"
        Me.chbRegular2.Size = New System.Drawing.Size(108, 24)
        Me.chbRegular2.TabIndex = 4
        Me.chbRegular2.Text = "定時チェック　２"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(250, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 23)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "時"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbRegular1
        '
        Me.chbRegular1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chbRegular1.Location = New System.Drawing.Point(8, 42)
        Me.chbRegular1.Name = "chbRegular1"
        Me.chbRegular1.Size = New System.Drawing.Size(108, 24)
        Me.chbRegular1.TabIndex = 2
        Me.chbRegular1.Text = "定時チェック　１"
        '
        'lblRegular
        '
        Me.lblRegular.BackColor = System.Drawing.Color.Transparent
        Me.lblRegular.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRegular.ForeColor = System.Drawing.Color.Black
        Me.lblRegular.Location = New System.Drawing.Point(250, 18)
        Me.lblRegular.Name = "lblRegular"
        Me.lblRegular.Size = New System.Drawing.Size(44, 23)
        Me.lblRegular.TabIndex = 19
        Me.lblRegular.Text = "分毎"
        Me.lblRegular.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtRegular
        '
        Me.txtRegular.Enabled = False
        Me.txtRegular.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRegular.Location = New System.Drawing.Point(122, 18)
        Me.txtRegular.Name = "txtRegular"
        Me.txtRegular.Size = New System.Drawing.Size(120, 22)
        Me.txtRegular.TabIndex = 1
        Me.txtRegular.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chbRegular
        '
        Me.chbRegular.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chbRegular.Location = New System.Drawing.Point(8, 18)
        Me.chbRegular.Name = "chbRegular"
        Me.chbRegular.Size = New System.Drawing.Size(108, 24)
        Me.chbRegular.TabIndex = 0
        Me.chbRegular.Text = "定期チェック"
        '
        'cmbRegular2
        '
        Me.cmbRegular2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRegular2.Enabled = False
        Me.cmbRegular2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbRegular2.Items.AddRange(New Object() {"0:00", "1:00", "2:00", "3:00", "4:00", "5:00", "6:00", "7:00", "8:00", "9:00", "10:00", "11:00", "12:00", "13:00", "14:00", "15:00", "16:00", "17:00", "18:00", "19:00", "20:00", "21:00", "22:00", "23:00"})
        Me.cmbRegular2.Location = New System.Drawing.Point(122, 67)
        Me.cmbRegular2.Name = "cmbRegular2"
        Me.cmbRegular2.Size = New System.Drawing.Size(121, 23)
        Me.cmbRegular2.TabIndex = 5
        '
        'cmbRegular3
        '
        Me.cmbRegular3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRegular3.Enabled = False
        Me.cmbRegular3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbRegular3.Items.AddRange(New Object() {"0:00", "1:00", "2:00", "3:00", "4:00", "5:00", "6:00", "7:00", "8:00", "9:00", "10:00", "11:00", "12:00", "13:00", "14:00", "15:00", "16:00", "17:00", "18:00", "19:00", "20:00", "21:00", "22:00", "23:00"})
        Me.cmbRegular3.Location = New System.Drawing.Point(122, 92)
        Me.cmbRegular3.Name = "cmbRegular3"
        Me.cmbRegular3.Size = New System.Drawing.Size(121, 23)
        Me.cmbRegular3.TabIndex = 7
        '
        'grbAMPLogon
        '
        Me.grbAMPLogon.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grbAMPLogon.Controls.Add(Me.chkSPAPI)
        Me.grbAMPLogon.Controls.Add(Me.btnSPAPITest)
        Me.grbAMPLogon.Controls.Add(Me.txtRefreshToken)
        Me.grbAMPLogon.Controls.Add(Me.Label29)
        Me.grbAMPLogon.Controls.Add(Me.Button5)
        Me.grbAMPLogon.Controls.Add(Me.txtPasswordID)
        Me.grbAMPLogon.Controls.Add(Me.Label77)
        Me.grbAMPLogon.Controls.Add(Me.txtUserID)
        Me.grbAMPLogon.Controls.Add(Me.Label32)
        Me.grbAMPLogon.Controls.Add(Me.Label7)
        Me.grbAMPLogon.Controls.Add(Me.cmbTeikiReport)
        Me.grbAMPLogon.Controls.Add(Me.btnTeikiReport)
        Me.grbAMPLogon.Controls.Add(Me.chkTeikiReport)
        Me.grbAMPLogon.Controls.Add(Me.btnMWSTest)
        Me.grbAMPLogon.Controls.Add(Me.chkMWS)
        Me.grbAMPLogon.Controls.Add(Me.btnSellerIDTest)
        Me.grbAMPLogon.Controls.Add(Me.txtSellerID)
        Me.grbAMPLogon.Controls.Add(Me.Label8)
        Me.grbAMPLogon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grbAMPLogon.Location = New System.Drawing.Point(10, 14)
        Me.grbAMPLogon.Name = "grbAMPLogon"
        Me.grbAMPLogon.Size = New System.Drawing.Size(710, 129)
        Me.grbAMPLogon.TabIndex = 0
        Me.grbAMPLogon.TabStop = False
        Me.grbAMPLogon.Text = "  [SP-API設定]  "
        '
        'chkSPAPI
        '
        Me.chkSPAPI.AutoSize = True
        Me.chkSPAPI.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.chkSPAPI.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSPAPI.Location = New System.Drawing.Point(24, 22)
        Me.chkSPAPI.Name = "chkSPAPI"
        Me.chkSPAPI.Size = New System.Drawing.Size(120, 17)
        Me.chkSPAPI.TabIndex = 15
        Me.chkSPAPI.Text = "SP-API設定完了"
        Me.chkSPAPI.UseVisualStyleBackColor = False
        '
        'btnSPAPITest
        '
        Me.btnSPAPITest.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSPAPITest.Location = New System.Drawing.Point(327, 16)
        Me.btnSPAPITest.Name = "btnSPAPITest"
        Me.btnSPAPITest.Size = New System.Drawing.Size(122, 23)
        Me.btnSPAPITest.TabIndex = 9
        Me.btnSPAPITest.TabStop = False
        Me.btnSPAPITest.Text = "SP-API接続テスト"
        Me.btnSPAPITest.UseVisualStyleBackColor = True
        '
        'txtRefreshToken
        '
        Me.txtRefreshToken.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRefreshToken.Location = New System.Drawing.Point(122, 104)
        Me.txtRefreshToken.Name = "txtRefreshToken"
        Me.txtRefreshToken.Size = New System.Drawing.Size(187, 22)
        Me.txtRefreshToken.TabIndex = 7
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label29.Location = New System.Drawing.Point(21, 109)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(101, 13)
        Me.Label29.TabIndex = 14
        Me.Label29.Text = "リフレッシュトークン"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.Gainsboro
        Me.Button5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button5.Location = New System.Drawing.Point(327, 103)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(122, 23)
        Me.Button5.TabIndex = 8
        Me.Button5.Text = "SP-API承認"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'txtPasswordID
        '
        Me.txtPasswordID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasswordID.Location = New System.Drawing.Point(573, 76)
        Me.txtPasswordID.Name = "txtPasswordID"
        Me.txtPasswordID.ReadOnly = True
        Me.txtPasswordID.Size = New System.Drawing.Size(131, 22)
        Me.txtPasswordID.TabIndex = 11
        '
        'Label77
        '
        Me.Label77.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label77.Location = New System.Drawing.Point(495, 73)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(72, 23)
        Me.Label77.TabIndex = 11
        Me.Label77.Text = "brasanex　ID"
        Me.Label77.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUserID
        '
        Me.txtUserID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserID.Location = New System.Drawing.Point(573, 47)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.ReadOnly = True
        Me.txtUserID.Size = New System.Drawing.Size(131, 22)
        Me.txtUserID.TabIndex = 10
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label32.Location = New System.Drawing.Point(495, 46)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(72, 23)
        Me.Label32.TabIndex = 9
        Me.Label32.Text = "ユーザーID"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(235, 49)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "ごと"
        '
        'cmbTeikiReport
        '
        Me.cmbTeikiReport.BackColor = System.Drawing.Color.White
        Me.cmbTeikiReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTeikiReport.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbTeikiReport.FormattingEnabled = True
        Me.cmbTeikiReport.Items.AddRange(New Object() {"１５分", "３０分", "１時間", "２時間", "４時間", "８時間", "１２時間", "停止"})
        Me.cmbTeikiReport.Location = New System.Drawing.Point(163, 44)
        Me.cmbTeikiReport.Name = "cmbTeikiReport"
        Me.cmbTeikiReport.Size = New System.Drawing.Size(66, 21)
        Me.cmbTeikiReport.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmbTeikiReport, "時間を選択して、右の「定期レポート設定」を押してください。")
        '
        'btnTeikiReport
        '
        Me.btnTeikiReport.BackColor = System.Drawing.Color.Gainsboro
        Me.btnTeikiReport.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTeikiReport.Location = New System.Drawing.Point(327, 44)
        Me.btnTeikiReport.Name = "btnTeikiReport"
        Me.btnTeikiReport.Size = New System.Drawing.Size(122, 23)
        Me.btnTeikiReport.TabIndex = 4
        Me.btnTeikiReport.Text = "定期レポート設定"
        Me.btnTeikiReport.UseVisualStyleBackColor = False
        '
        'chkTeikiReport
        '
        Me.chkTeikiReport.AutoSize = True
        Me.chkTeikiReport.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.chkTeikiReport.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkTeikiReport.Location = New System.Drawing.Point(24, 46)
        Me.chkTeikiReport.Name = "chkTeikiReport"
        Me.chkTeikiReport.Size = New System.Drawing.Size(145, 17)
        Me.chkTeikiReport.TabIndex = 2
        Me.chkTeikiReport.Text = "定期レポート設定完了"
        Me.chkTeikiReport.UseVisualStyleBackColor = False
        '
        'btnMWSTest
        '
        Me.btnMWSTest.BackColor = System.Drawing.Color.Gainsboro
        Me.btnMWSTest.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMWSTest.Location = New System.Drawing.Point(498, 104)
        Me.btnMWSTest.Name = "btnMWSTest"
        Me.btnMWSTest.Size = New System.Drawing.Size(122, 23)
        Me.btnMWSTest.TabIndex = 1
        Me.btnMWSTest.Text = "ＭＷＳ接続テスト"
        Me.btnMWSTest.UseVisualStyleBackColor = False
        Me.btnMWSTest.Visible = False
        '
        'chkMWS
        '
        Me.chkMWS.AutoSize = True
        Me.chkMWS.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.chkMWS.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMWS.Location = New System.Drawing.Point(498, 20)
        Me.chkMWS.Name = "chkMWS"
        Me.chkMWS.Size = New System.Drawing.Size(106, 17)
        Me.chkMWS.TabIndex = 0
        Me.chkMWS.Text = "MWS設定完了"
        Me.chkMWS.UseVisualStyleBackColor = False
        Me.chkMWS.Visible = False
        '
        'btnSellerIDTest
        '
        Me.btnSellerIDTest.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSellerIDTest.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSellerIDTest.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSellerIDTest.Location = New System.Drawing.Point(327, 73)
        Me.btnSellerIDTest.Name = "btnSellerIDTest"
        Me.btnSellerIDTest.Size = New System.Drawing.Size(122, 23)
        Me.btnSellerIDTest.TabIndex = 6
        Me.btnSellerIDTest.Text = "セラーＩＤ確認テスト"
        Me.btnSellerIDTest.UseVisualStyleBackColor = False
        '
        'txtSellerID
        '
        Me.txtSellerID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSellerID.Location = New System.Drawing.Point(122, 73)
        Me.txtSellerID.Name = "txtSellerID"
        Me.txtSellerID.ReadOnly = True
        Me.txtSellerID.Size = New System.Drawing.Size(187, 22)
        Me.txtSellerID.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(21, 73)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(128, 23)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "セラーID"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpSigneture
        '
        Me.grpSigneture.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpSigneture.Controls.Add(Me.txtSigName)
        Me.grpSigneture.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpSigneture.Location = New System.Drawing.Point(10, 391)
        Me.grpSigneture.Name = "grpSigneture"
        Me.grpSigneture.Size = New System.Drawing.Size(710, 134)
        Me.grpSigneture.TabIndex = 3
        Me.grpSigneture.TabStop = False
        Me.grpSigneture.Text = "  [メール署名]  "
        '
        'txtSigName
        '
        Me.txtSigName.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSigName.Location = New System.Drawing.Point(4, 20)
        Me.txtSigName.Multiline = True
        Me.txtSigName.Name = "txtSigName"
        Me.txtSigName.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSigName.Size = New System.Drawing.Size(704, 108)
        Me.txtSigName.TabIndex = 14
        '
        'tbpMail2
        '
        Me.tbpMail2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpMail2.Controls.Add(Me.grpDeliveryAttention)
        Me.tbpMail2.Controls.Add(Me.grpOrderConfirm)
        Me.tbpMail2.Location = New System.Drawing.Point(4, 23)
        Me.tbpMail2.Name = "tbpMail2"
        Me.tbpMail2.Size = New System.Drawing.Size(728, 536)
        Me.tbpMail2.TabIndex = 4
        Me.tbpMail2.Text = "受注関係２"
        '
        'grpDeliveryAttention
        '
        Me.grpDeliveryAttention.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpDeliveryAttention.Controls.Add(Me.cmbShipCompany)
        Me.grpDeliveryAttention.Controls.Add(Me.lblShipCompany)
        Me.grpDeliveryAttention.Controls.Add(Me.txtShipMethod)
        Me.grpDeliveryAttention.Controls.Add(Me.lblShipMethod)
        Me.grpDeliveryAttention.Controls.Add(Me.ckbDeliveryAuto)
        Me.grpDeliveryAttention.Controls.Add(Me.tbpDelivCompGreet)
        Me.grpDeliveryAttention.Controls.Add(Me.lblDelivCompGreet)
        Me.grpDeliveryAttention.Controls.Add(Me.lblDelivAttenGreet)
        Me.grpDeliveryAttention.Controls.Add(Me.txtDeliveryGreeting)
        Me.grpDeliveryAttention.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpDeliveryAttention.Location = New System.Drawing.Point(8, 163)
        Me.grpDeliveryAttention.Name = "grpDeliveryAttention"
        Me.grpDeliveryAttention.Size = New System.Drawing.Size(712, 353)
        Me.grpDeliveryAttention.TabIndex = 1
        Me.grpDeliveryAttention.TabStop = False
        Me.grpDeliveryAttention.Text = "  [発送連絡メール]  "
        '
        'cmbShipCompany
        '
        Me.cmbShipCompany.BackColor = System.Drawing.Color.White
        Me.cmbShipCompany.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShipCompany.Enabled = False
        Me.cmbShipCompany.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbShipCompany.FormattingEnabled = True
        Me.cmbShipCompany.Location = New System.Drawing.Point(578, 318)
        Me.cmbShipCompany.Name = "cmbShipCompany"
        Me.cmbShipCompany.Size = New System.Drawing.Size(122, 23)
        Me.cmbShipCompany.TabIndex = 60
        '
        'lblShipCompany
        '
        Me.lblShipCompany.Enabled = False
        Me.lblShipCompany.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipCompany.Location = New System.Drawing.Point(516, 322)
        Me.lblShipCompany.Name = "lblShipCompany"
        Me.lblShipCompany.Size = New System.Drawing.Size(70, 16)
        Me.lblShipCompany.TabIndex = 58
        Me.lblShipCompany.Text = "運送会社"
        '
        'txtShipMethod
        '
        Me.txtShipMethod.Enabled = False
        Me.txtShipMethod.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShipMethod.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtShipMethod.Location = New System.Drawing.Point(380, 318)
        Me.txtShipMethod.Name = "txtShipMethod"
        Me.txtShipMethod.Size = New System.Drawing.Size(130, 22)
        Me.txtShipMethod.TabIndex = 57
        '
        'lblShipMethod
        '
        Me.lblShipMethod.Enabled = False
        Me.lblShipMethod.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipMethod.Location = New System.Drawing.Point(311, 322)
        Me.lblShipMethod.Name = "lblShipMethod"
        Me.lblShipMethod.Size = New System.Drawing.Size(65, 16)
        Me.lblShipMethod.TabIndex = 56
        Me.lblShipMethod.Text = "発送方法"
        '
        'ckbDeliveryAuto
        '
        Me.ckbDeliveryAuto.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbDeliveryAuto.Location = New System.Drawing.Point(10, 305)
        Me.ckbDeliveryAuto.Name = "ckbDeliveryAuto"
        Me.ckbDeliveryAuto.Size = New System.Drawing.Size(251, 24)
        Me.ckbDeliveryAuto.TabIndex = 1
        '
        'tbpDelivCompGreet
        '
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpYamato)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpSashi)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpYupack)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpSagawa)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbp500)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpClickPost)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpYupacket)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpOther1)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpOther2)
        Me.tbpDelivCompGreet.Controls.Add(Me.tbpOther3)
        Me.tbpDelivCompGreet.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbpDelivCompGreet.Location = New System.Drawing.Point(8, 141)
        Me.tbpDelivCompGreet.Name = "tbpDelivCompGreet"
        Me.tbpDelivCompGreet.SelectedIndex = 0
        Me.tbpDelivCompGreet.Size = New System.Drawing.Size(696, 163)
        Me.tbpDelivCompGreet.TabIndex = 54
        '
        'tbpYamato
        '
        Me.tbpYamato.Controls.Add(Me.txtYamato)
        Me.tbpYamato.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbpYamato.Location = New System.Drawing.Point(4, 23)
        Me.tbpYamato.Name = "tbpYamato"
        Me.tbpYamato.Size = New System.Drawing.Size(688, 136)
        Me.tbpYamato.TabIndex = 0
        Me.tbpYamato.Text = "クロネコDM便"
        Me.tbpYamato.UseVisualStyleBackColor = True
        '
        'txtYamato
        '
        Me.txtYamato.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYamato.Location = New System.Drawing.Point(0, 0)
        Me.txtYamato.Multiline = True
        Me.txtYamato.Name = "txtYamato"
        Me.txtYamato.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtYamato.Size = New System.Drawing.Size(692, 142)
        Me.txtYamato.TabIndex = 0
        '
        'tbpSashi
        '
        Me.tbpSashi.Controls.Add(Me.txtSash)
        Me.tbpSashi.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbpSashi.Location = New System.Drawing.Point(4, 23)
        Me.tbpSashi.Name = "tbpSashi"
        Me.tbpSashi.Size = New System.Drawing.Size(688, 136)
        Me.tbpSashi.TabIndex = 2
        Me.tbpSashi.Text = "ゆうメール"
        Me.tbpSashi.UseVisualStyleBackColor = True
        '
        'txtSash
        '
        Me.txtSash.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSash.Location = New System.Drawing.Point(0, 0)
        Me.txtSash.Multiline = True
        Me.txtSash.Name = "txtSash"
        Me.txtSash.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSash.Size = New System.Drawing.Size(692, 142)
        Me.txtSash.TabIndex = 2
        '
        'tbpYupack
        '
        Me.tbpYupack.Controls.Add(Me.txtYuPack)
        Me.tbpYupack.Location = New System.Drawing.Point(4, 23)
        Me.tbpYupack.Name = "tbpYupack"
        Me.tbpYupack.Size = New System.Drawing.Size(688, 136)
        Me.tbpYupack.TabIndex = 3
        Me.tbpYupack.Text = "ゆうパック"
        Me.tbpYupack.UseVisualStyleBackColor = True
        '
        'txtYuPack
        '
        Me.txtYuPack.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYuPack.Location = New System.Drawing.Point(0, 0)
        Me.txtYuPack.Multiline = True
        Me.txtYuPack.Name = "txtYuPack"
        Me.txtYuPack.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtYuPack.Size = New System.Drawing.Size(692, 142)
        Me.txtYuPack.TabIndex = 2
        '
        'tbpSagawa
        '
        Me.tbpSagawa.Controls.Add(Me.txtSagawa)
        Me.tbpSagawa.Location = New System.Drawing.Point(4, 23)
        Me.tbpSagawa.Name = "tbpSagawa"
        Me.tbpSagawa.Size = New System.Drawing.Size(688, 136)
        Me.tbpSagawa.TabIndex = 1
        Me.tbpSagawa.Text = "飛脚メール便"
        Me.tbpSagawa.UseVisualStyleBackColor = True
        '
        'txtSagawa
        '
        Me.txtSagawa.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSagawa.Location = New System.Drawing.Point(0, 0)
        Me.txtSagawa.Multiline = True
        Me.txtSagawa.Name = "txtSagawa"
        Me.txtSagawa.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSagawa.Size = New System.Drawing.Size(692, 142)
        Me.txtSagawa.TabIndex = 1
        '
        'tbp500
        '
        Me.tbp500.Controls.Add(Me.txt500)
        Me.tbp500.Location = New System.Drawing.Point(4, 23)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub

End Class
End Namespace
