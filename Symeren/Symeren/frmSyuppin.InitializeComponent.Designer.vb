Namespace Symeren
Partial Class frmSyuppin
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSyuppin))
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSalesRank = New System.Windows.Forms.TextBox()
        Me.txtCategory = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.picBook = New System.Windows.Forms.PictureBox()
        Me.txtFormattedPrice = New System.Windows.Forms.Label()
        Me.lblFormattedPrice = New System.Windows.Forms.Label()
        Me.txtPublicationDate = New System.Windows.Forms.Label()
        Me.lblPublicationDate = New System.Windows.Forms.Label()
        Me.lblSalesRank = New System.Windows.Forms.Label()
        Me.txtShipStatus = New System.Windows.Forms.Label()
        Me.lblShip = New System.Windows.Forms.Label()
        Me.txtPublisher = New System.Windows.Forms.Label()
        Me.lblPublisher = New System.Windows.Forms.Label()
        Me.txtAuthor = New System.Windows.Forms.Label()
        Me.lblAuthor = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.grpGoodsExhibit = New System.Windows.Forms.GroupBox()
        Me.btnGoDeltaTracer = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblFBAJikohassou = New System.Windows.Forms.Label()
        Me.txtMyTotalFBA = New System.Windows.Forms.Label()
        Me.btnAmazon3 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblNewCart1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblOldCart1 = New System.Windows.Forms.Label()
        Me.lblNewCart = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAmazon2 = New System.Windows.Forms.Button()
        Me.cmbTimeOut = New System.Windows.Forms.ComboBox()
        Me.txtMyTotal = New System.Windows.Forms.Label()
        Me.btnAmazon = New System.Windows.Forms.Button()
        Me.lblOldCart = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblShipRating5 = New System.Windows.Forms.Label()
        Me.lblShipCondition5 = New System.Windows.Forms.Label()
        Me.lblShipPrice5 = New System.Windows.Forms.Label()
        Me.lblShipRating4 = New System.Windows.Forms.Label()
        Me.lblShipCondition4 = New System.Windows.Forms.Label()
        Me.lblShipPrice4 = New System.Windows.Forms.Label()
        Me.lblShipRating3 = New System.Windows.Forms.Label()
        Me.lblShipCondition3 = New System.Windows.Forms.Label()
        Me.lblShipPrice3 = New System.Windows.Forms.Label()
        Me.lblShipRating2 = New System.Windows.Forms.Label()
        Me.lblShipCondition2 = New System.Windows.Forms.Label()
        Me.lblShipPrice2 = New System.Windows.Forms.Label()
        Me.lblShipRating1 = New System.Windows.Forms.Label()
        Me.lblShipCondition1 = New System.Windows.Forms.Label()
        Me.lblShipPrice1 = New System.Windows.Forms.Label()
        Me.lblShipRating = New System.Windows.Forms.Label()
        Me.lblShipCondition = New System.Windows.Forms.Label()
        Me.lblShipPrice = New System.Windows.Forms.Label()
        Me.txtTotalUsed = New System.Windows.Forms.Label()
        Me.lblTotalUsed = New System.Windows.Forms.Label()
        Me.txtASIN = New System.Windows.Forms.Label()
        Me.lblLowestUsedPrice = New System.Windows.Forms.Label()
        Me.btnYAuction = New System.Windows.Forms.GroupBox()
        Me.btnDangerous = New System.Windows.Forms.Button()
        Me.cmbShipGroup = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkCod = New System.Windows.Forms.CheckBox()
        Me.chkCvs = New System.Windows.Forms.CheckBox()
        Me.lblYenn = New System.Windows.Forms.Label()
        Me.txtShippingPrice = New System.Windows.Forms.TextBox()
        Me.lblShippingPrice = New System.Windows.Forms.Label()
        Me.numQuantity = New System.Windows.Forms.NumericUpDown()
        Me.txtHighPrice = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtHelp10 = New System.Windows.Forms.TextBox()
        Me.txtLowPrice = New System.Windows.Forms.TextBox()
        Me.txtHelp9 = New System.Windows.Forms.TextBox()
        Me.lblCommentHelp = New System.Windows.Forms.Label()
        Me.txtHelp8 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnHelp10 = New System.Windows.Forms.Button()
        Me.txtHelp1 = New System.Windows.Forms.TextBox()
        Me.txtHelp7 = New System.Windows.Forms.TextBox()
        Me.cmbOverSeaDeliv = New System.Windows.Forms.ComboBox()
        Me.txtHelp6 = New System.Windows.Forms.TextBox()
        Me.btnHelp9 = New System.Windows.Forms.Button()
        Me.btnCommentCls = New System.Windows.Forms.Button()
        Me.btnHelp8 = New System.Windows.Forms.Button()
        Me.btnHelp1 = New System.Windows.Forms.Button()
        Me.btnHelp7 = New System.Windows.Forms.Button()
        Me.cmbChange = New System.Windows.Forms.ComboBox()
        Me.btnHelp6 = New System.Windows.Forms.Button()
        Me.lblChange = New System.Windows.Forms.Label()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.txtHelp2 = New System.Windows.Forms.TextBox()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.txtBuyPrice = New System.Windows.Forms.TextBox()
        Me.txtISBN = New System.Windows.Forms.TextBox()
        Me.txtHelp5 = New System.Windows.Forms.TextBox()
        Me.txtSKU = New System.Windows.Forms.TextBox()
        Me.btnHelp2 = New System.Windows.Forms.Button()
        Me.lblPrice = New System.Windows.Forms.Label()
        Me.txtHelp4 = New System.Windows.Forms.TextBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.cmbCondition = New System.Windows.Forms.ComboBox()
        Me.txtHelp3 = New System.Windows.Forms.TextBox()
        Me.lblCondition = New System.Windows.Forms.Label()
        Me.btnHelp3 = New System.Windows.Forms.Button()
        Me.lblQuantity = New System.Windows.Forms.Label()
        Me.btnHelp4 = New System.Windows.Forms.Button()
        Me.lblBuyPrice = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnHelp5 = New System.Windows.Forms.Button()
        Me.lblISBN = New System.Windows.Forms.Label()
        Me.lblSKU = New System.Windows.Forms.Label()
        Me.lblOverSeaDeliv = New System.Windows.Forms.Label()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnEnvirionment = New System.Windows.Forms.Button()
        Me.btnCls = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnBatchExhibit = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.lblProcCont = New System.Windows.Forms.Label()
        Me.btnSymerenSave = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblOldMagazine = New System.Windows.Forms.Label()
        Me.lblBigProduct = New System.Windows.Forms.Label()
        CType(Me.picBook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpGoodsExhibit.SuspendLayout()
        Me.btnYAuction.SuspendLayout()
        CType(Me.numQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(168, 118)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(350, 15)
        Me.Label8.TabIndex = 70
        Me.Label8.Text = "ＣＤ、ＤＶＤ、ステッカー等、付録の有無にご注意下さい"
        Me.Label8.Visible = False
        '
        'txtSalesRank
        '
        Me.txtSalesRank.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtSalesRank.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSalesRank.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.txtSalesRank.Location = New System.Drawing.Point(603, 63)
        Me.txtSalesRank.Name = "txtSalesRank"
        Me.txtSalesRank.ReadOnly = True
        Me.txtSalesRank.Size = New System.Drawing.Size(112, 23)
        Me.txtSalesRank.TabIndex = 13
        Me.txtSalesRank.TabStop = False
        Me.txtSalesRank.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCategory
        '
        Me.txtCategory.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCategory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtCategory.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCategory.Location = New System.Drawing.Point(603, 89)
        Me.txtCategory.Name = "txtCategory"
        Me.txtCategory.Size = New System.Drawing.Size(112, 24)
        Me.txtCategory.TabIndex = 15
        Me.txtCategory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(521, 89)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 23)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "カテゴリー"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picBook
        '
        Me.picBook.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.picBook.Location = New System.Drawing.Point(745, 5)
        Me.picBook.Name = "picBook"
        Me.picBook.Size = New System.Drawing.Size(267, 376)
        Me.picBook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBook.TabIndex = 69
        Me.picBook.TabStop = False
        '
        'txtFormattedPrice
        '
        Me.txtFormattedPrice.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtFormattedPrice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtFormattedPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFormattedPrice.Location = New System.Drawing.Point(603, 37)
        Me.txtFormattedPrice.Name = "txtFormattedPrice"
        Me.txtFormattedPrice.Size = New System.Drawing.Size(112, 24)
        Me.txtFormattedPrice.TabIndex = 11
        Me.txtFormattedPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFormattedPrice
        '
        Me.lblFormattedPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblFormattedPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFormattedPrice.Location = New System.Drawing.Point(508, 37)
        Me.lblFormattedPrice.Name = "lblFormattedPrice"
        Me.lblFormattedPrice.Size = New System.Drawing.Size(98, 23)
        Me.lblFormattedPrice.TabIndex = 10
        Me.lblFormattedPrice.Text = "価格(税抜き)"
        Me.lblFormattedPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtPublicationDate
        '
        Me.txtPublicationDate.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtPublicationDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPublicationDate.Font = New System.Drawing.Font("MS UI Gothic", 11.25!)
        Me.txtPublicationDate.Location = New System.Drawing.Point(603, 11)
        Me.txtPublicationDate.Name = "txtPublicationDate"
        Me.txtPublicationDate.Size = New System.Drawing.Size(112, 24)
        Me.txtPublicationDate.TabIndex = 9
        Me.txtPublicationDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPublicationDate
        '
        Me.lblPublicationDate.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblPublicationDate.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPublicationDate.Location = New System.Drawing.Point(521, 11)
        Me.lblPublicationDate.Name = "lblPublicationDate"
        Me.lblPublicationDate.Size = New System.Drawing.Size(72, 23)
        Me.lblPublicationDate.TabIndex = 8
        Me.lblPublicationDate.Text = "発売年月"
        Me.lblPublicationDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSalesRank
        '
        Me.lblSalesRank.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblSalesRank.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSalesRank.Location = New System.Drawing.Point(521, 63)
        Me.lblSalesRank.Name = "lblSalesRank"
        Me.lblSalesRank.Size = New System.Drawing.Size(72, 23)
        Me.lblSalesRank.TabIndex = 12
        Me.lblSalesRank.Text = "ランキング"
        Me.lblSalesRank.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtShipStatus
        '
        Me.txtShipStatus.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtShipStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtShipStatus.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShipStatus.Location = New System.Drawing.Point(94, 89)
        Me.txtShipStatus.Name = "txtShipStatus"
        Me.txtShipStatus.Size = New System.Drawing.Size(407, 24)
        Me.txtShipStatus.TabIndex = 7
        Me.txtShipStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtShipStatus.UseMnemonic = False
        '
        'lblShip
        '
        Me.lblShip.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblShip.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShip.Location = New System.Drawing.Point(14, 89)
        Me.lblShip.Name = "lblShip"
        Me.lblShip.Size = New System.Drawing.Size(72, 23)
        Me.lblShip.TabIndex = 6
        Me.lblShip.Text = "発送状況"
        Me.lblShip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtPublisher
        '
        Me.txtPublisher.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtPublisher.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPublisher.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPublisher.Location = New System.Drawing.Point(94, 37)
        Me.txtPublisher.Name = "txtPublisher"
        Me.txtPublisher.Size = New System.Drawing.Size(407, 24)
        Me.txtPublisher.TabIndex = 3
        Me.txtPublisher.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtPublisher.UseMnemonic = False
        '
        'lblPublisher
        '
        Me.lblPublisher.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblPublisher.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPublisher.Location = New System.Drawing.Point(14, 37)
        Me.lblPublisher.Name = "lblPublisher"
        Me.lblPublisher.Size = New System.Drawing.Size(72, 23)
        Me.lblPublisher.TabIndex = 2
        Me.lblPublisher.Text = "出 版 社"
        Me.lblPublisher.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtAuthor
        '
        Me.txtAuthor.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtAuthor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtAuthor.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAuthor.Location = New System.Drawing.Point(94, 63)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(407, 24)
        Me.txtAuthor.TabIndex = 5
        Me.txtAuthor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtAuthor.UseMnemonic = False
        '
        'lblAuthor
        '
        Me.lblAuthor.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblAuthor.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAuthor.Location = New System.Drawing.Point(14, 63)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.Size = New System.Drawing.Size(72, 23)
        Me.lblAuthor.TabIndex = 4
        Me.lblAuthor.Text = "著　　者"
        Me.lblAuthor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtTitle
        '
        Me.txtTitle.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTitle.Location = New System.Drawing.Point(94, 11)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(407, 24)
        Me.txtTitle.TabIndex = 1
        Me.txtTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtTitle.UseMnemonic = False
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(14, 11)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(72, 23)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "タ イ ト ル"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpGoodsExhibit
        '
        Me.grpGoodsExhibit.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpGoodsExhibit.Controls.Add(Me.btnGoDeltaTracer)
        Me.grpGoodsExhibit.Controls.Add(Me.Label12)
        Me.grpGoodsExhibit.Controls.Add(Me.Label11)
        Me.grpGoodsExhibit.Controls.Add(Me.lblFBAJikohassou)
        Me.grpGoodsExhibit.Controls.Add(Me.txtMyTotalFBA)
        Me.grpGoodsExhibit.Controls.Add(Me.btnAmazon3)
        Me.grpGoodsExhibit.Controls.Add(Me.Label9)
        Me.grpGoodsExhibit.Controls.Add(Me.lblNewCart1)
        Me.grpGoodsExhibit.Controls.Add(Me.Label3)
        Me.grpGoodsExhibit.Controls.Add(Me.lblOldCart1)
        Me.grpGoodsExhibit.Controls.Add(Me.lblNewCart)
        Me.grpGoodsExhibit.Controls.Add(Me.Label1)
        Me.grpGoodsExhibit.Controls.Add(Me.btnAmazon2)
        Me.grpGoodsExhibit.Controls.Add(Me.cmbTimeOut)
        Me.grpGoodsExhibit.Controls.Add(Me.txtMyTotal)
        Me.grpGoodsExhibit.Controls.Add(Me.btnAmazon)
        Me.grpGoodsExhibit.Controls.Add(Me.lblOldCart)
        Me.grpGoodsExhibit.Controls.Add(Me.Label2)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipRating5)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipCondition5)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipPrice5)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipRating4)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipCondition4)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipPrice4)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipRating3)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipCondition3)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipPrice3)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipRating2)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipCondition2)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipPrice2)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipRating1)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipCondition1)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipPrice1)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipRating)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipCondition)
        Me.grpGoodsExhibit.Controls.Add(Me.lblShipPrice)
        Me.grpGoodsExhibit.Controls.Add(Me.txtTotalUsed)
        Me.grpGoodsExhibit.Controls.Add(Me.lblTotalUsed)
        Me.grpGoodsExhibit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpGoodsExhibit.Location = New System.Drawing.Point(8, 192)
        Me.grpGoodsExhibit.Name = "grpGoodsExhibit"
        Me.grpGoodsExhibit.Size = New System.Drawing.Size(731, 189)
        Me.grpGoodsExhibit.TabIndex = 0
        Me.grpGoodsExhibit.TabStop = False
        Me.grpGoodsExhibit.Text = "  [出品情報]  "
        '
        'btnGoDeltaTracer
        '
        Me.btnGoDeltaTracer.BackColor = System.Drawing.Color.Gainsboro
        Me.btnGoDeltaTracer.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.btnGoDeltaTracer.Location = New System.Drawing.Point(619, 14)
        Me.btnGoDeltaTracer.Name = "btnGoDeltaTracer"
        Me.btnGoDeltaTracer.Size = New System.Drawing.Size(103, 24)
        Me.btnGoDeltaTracer.TabIndex = 0
        Me.btnGoDeltaTracer.TabStop = False
        Me.btnGoDeltaTracer.Text = "デルタトレーサー"
        Me.btnGoDeltaTracer.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(294, 18)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 20)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "FBA"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(202, 18)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 20)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "自己"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFBAJikohassou
        '
        Me.lblFBAJikohassou.AutoSize = True
        Me.lblFBAJikohassou.Font = New System.Drawing.Font("MS UI Gothic", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFBAJikohassou.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblFBAJikohassou.Location = New System.Drawing.Point(409, 94)
        Me.lblFBAJikohassou.Name = "lblFBAJikohassou"
        Me.lblFBAJikohassou.Size = New System.Drawing.Size(124, 48)
        Me.lblFBAJikohassou.TabIndex = 31
        Me.lblFBAJikohassou.Text = "ＦＢＡ"
        '
        'txtMyTotalFBA
        '
        Me.txtMyTotalFBA.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtMyTotalFBA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtMyTotalFBA.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMyTotalFBA.Location = New System.Drawing.Point(334, 18)
        Me.txtMyTotalFBA.Name = "txtMyTotalFBA"
        Me.txtMyTotalFBA.Size = New System.Drawing.Size(48, 20)
        Me.txtMyTotalFBA.TabIndex = 10
        Me.txtMyTotalFBA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAmazon3
        '
        Me.btnAmazon3.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAmazon3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAmazon3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAmazon3.ForeColor = System.Drawing.Color.Black
        Me.btnAmazon3.Location = New System.Drawing.Point(646, 158)
        Me.btnAmazon3.Name = "btnAmazon3"
        Me.btnAmazon3.Size = New System.Drawing.Size(76, 24)
        Me.btnAmazon3.TabIndex = 3
        Me.btnAmazon3.TabStop = False
        Me.btnAmazon3.Text = "FBA料金"
        Me.btnAmazon3.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(81, 117)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(221, 30)
        Me.Label9.TabIndex = 71
        Me.Label9.Text = "価格情報の取得に失敗しました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "価格は正確ではありません。"
        Me.Label9.Visible = False
        '
        'lblNewCart1
        '
        Me.lblNewCart1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblNewCart1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNewCart1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNewCart1.Location = New System.Drawing.Point(391, 58)
        Me.lblNewCart1.Name = "lblNewCart1"
        Me.lblNewCart1.Size = New System.Drawing.Size(164, 20)
        Me.lblNewCart1.TabIndex = 28
        Me.lblNewCart1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(561, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "秒"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label3.Visible = False
        '
        'lblOldCart1
        '
        Me.lblOldCart1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblOldCart1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOldCart1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOldCart1.Location = New System.Drawing.Point(559, 58)
        Me.lblOldCart1.Name = "lblOldCart1"
        Me.lblOldCart1.Size = New System.Drawing.Size(164, 20)
        Me.lblOldCart1.TabIndex = 30
        Me.lblOldCart1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNewCart
        '
        Me.lblNewCart.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblNewCart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNewCart.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNewCart.Location = New System.Drawing.Point(391, 42)
        Me.lblNewCart.Name = "lblNewCart"
        Me.lblNewCart.Size = New System.Drawing.Size(164, 16)
        Me.lblNewCart.TabIndex = 27
        Me.lblNewCart.Text = "新品カート"
        Me.lblNewCart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(408, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 20)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "タイムアウト"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'btnAmazon2
        '
        Me.btnAmazon2.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAmazon2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAmazon2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAmazon2.ForeColor = System.Drawing.Color.Black
        Me.btnAmazon2.Location = New System.Drawing.Point(393, 158)
        Me.btnAmazon2.Name = "btnAmazon2"
        Me.btnAmazon2.Size = New System.Drawing.Size(129, 24)
        Me.btnAmazon2.TabIndex = 1
        Me.btnAmazon2.TabStop = False
        Me.btnAmazon2.Text = "Amazonカタログ"
        Me.btnAmazon2.UseVisualStyleBackColor = False
        '
        'cmbTimeOut
        '
        Me.cmbTimeOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTimeOut.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbTimeOut.FormattingEnabled = True
        Me.cmbTimeOut.Items.AddRange(New Object() {"10", "20", "30", "40", "50", "60", "90", "120", "150", "180", "210", "240"})
        Me.cmbTimeOut.Location = New System.Drawing.Point(481, 14)
        Me.cmbTimeOut.Name = "cmbTimeOut"
        Me.cmbTimeOut.Size = New System.Drawing.Size(74, 21)
        Me.cmbTimeOut.TabIndex = 25
        Me.cmbTimeOut.TabStop = False
        Me.cmbTimeOut.Visible = False
        '
        'txtMyTotal
        '
        Me.txtMyTotal.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtMyTotal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtMyTotal.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMyTotal.Location = New System.Drawing.Point(239, 18)
        Me.txtMyTotal.Name = "txtMyTotal"
        Me.txtMyTotal.Size = New System.Drawing.Size(48, 20)
        Me.txtMyTotal.TabIndex = 8
        Me.txtMyTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAmazon
        '
        Me.btnAmazon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAmazon.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAmazon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAmazon.ForeColor = System.Drawing.Color.Black
        Me.btnAmazon.Location = New System.Drawing.Point(530, 158)
        Me.btnAmazon.Name = "btnAmazon"
        Me.btnAmazon.Size = New System.Drawing.Size(113, 24)
        Me.btnAmazon.TabIndex = 2
        Me.btnAmazon.TabStop = False
        Me.btnAmazon.Text = "Amazon出品者"
        Me.btnAmazon.UseVisualStyleBackColor = False
        '
        'lblOldCart
        '
        Me.lblOldCart.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblOldCart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOldCart.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOldCart.Location = New System.Drawing.Point(559, 42)
        Me.lblOldCart.Name = "lblOldCart"
        Me.lblOldCart.Size = New System.Drawing.Size(164, 16)
        Me.lblOldCart.TabIndex = 29
        Me.lblOldCart.Text = "中古カート"
        Me.lblOldCart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(144, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "自出品"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblShipRating5
        '
        Me.lblShipRating5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipRating5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipRating5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipRating5.Location = New System.Drawing.Point(319, 160)
        Me.lblShipRating5.Name = "lblShipRating5"
        Me.lblShipRating5.Size = New System.Drawing.Size(63, 22)
        Me.lblShipRating5.TabIndex = 23
        Me.lblShipRating5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblShipCondition5
        '
        Me.lblShipCondition5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipCondition5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipCondition5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipCondition5.Location = New System.Drawing.Point(194, 160)
        Me.lblShipCondition5.Name = "lblShipCondition5"
        Me.lblShipCondition5.Size = New System.Drawing.Size(120, 22)
        Me.lblShipCondition5.TabIndex = 22
        Me.lblShipCondition5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipPrice5
        '
        Me.lblShipPrice5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipPrice5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipPrice5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipPrice5.Location = New System.Drawing.Point(14, 160)
        Me.lblShipPrice5.Name = "lblShipPrice5"
        Me.lblShipPrice5.Size = New System.Drawing.Size(174, 22)
        Me.lblShipPrice5.TabIndex = 21
        Me.lblShipPrice5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipRating4
        '
        Me.lblShipRating4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipRating4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipRating4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipRating4.Location = New System.Drawing.Point(319, 134)
        Me.lblShipRating4.Name = "lblShipRating4"
        Me.lblShipRating4.Size = New System.Drawing.Size(63, 22)
        Me.lblShipRating4.TabIndex = 20
        Me.lblShipRating4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblShipCondition4
        '
        Me.lblShipCondition4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipCondition4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipCondition4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipCondition4.Location = New System.Drawing.Point(194, 134)
        Me.lblShipCondition4.Name = "lblShipCondition4"
        Me.lblShipCondition4.Size = New System.Drawing.Size(120, 22)
        Me.lblShipCondition4.TabIndex = 19
        Me.lblShipCondition4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipPrice4
        '
        Me.lblShipPrice4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipPrice4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipPrice4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipPrice4.Location = New System.Drawing.Point(14, 134)
        Me.lblShipPrice4.Name = "lblShipPrice4"
        Me.lblShipPrice4.Size = New System.Drawing.Size(174, 22)
        Me.lblShipPrice4.TabIndex = 18
        Me.lblShipPrice4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipRating3
        '
        Me.lblShipRating3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipRating3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipRating3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipRating3.Location = New System.Drawing.Point(319, 109)
        Me.lblShipRating3.Name = "lblShipRating3"
        Me.lblShipRating3.Size = New System.Drawing.Size(63, 22)
        Me.lblShipRating3.TabIndex = 17
        Me.lblShipRating3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblShipCondition3
        '
        Me.lblShipCondition3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipCondition3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipCondition3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipCondition3.Location = New System.Drawing.Point(194, 109)
        Me.lblShipCondition3.Name = "lblShipCondition3"
        Me.lblShipCondition3.Size = New System.Drawing.Size(120, 22)
        Me.lblShipCondition3.TabIndex = 16
        Me.lblShipCondition3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipPrice3
        '
        Me.lblShipPrice3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipPrice3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipPrice3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipPrice3.Location = New System.Drawing.Point(14, 109)
        Me.lblShipPrice3.Name = "lblShipPrice3"
        Me.lblShipPrice3.Size = New System.Drawing.Size(174, 22)
        Me.lblShipPrice3.TabIndex = 15
        Me.lblShipPrice3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipRating2
        '
        Me.lblShipRating2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipRating2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipRating2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipRating2.Location = New System.Drawing.Point(319, 84)
        Me.lblShipRating2.Name = "lblShipRating2"
        Me.lblShipRating2.Size = New System.Drawing.Size(63, 22)
        Me.lblShipRating2.TabIndex = 14
        Me.lblShipRating2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblShipCondition2
        '
        Me.lblShipCondition2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipCondition2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipCondition2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipCondition2.Location = New System.Drawing.Point(194, 84)
        Me.lblShipCondition2.Name = "lblShipCondition2"
        Me.lblShipCondition2.Size = New System.Drawing.Size(120, 22)
        Me.lblShipCondition2.TabIndex = 13
        Me.lblShipCondition2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipPrice2
        '
        Me.lblShipPrice2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipPrice2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipPrice2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipPrice2.Location = New System.Drawing.Point(14, 84)
        Me.lblShipPrice2.Name = "lblShipPrice2"
        Me.lblShipPrice2.Size = New System.Drawing.Size(174, 22)
        Me.lblShipPrice2.TabIndex = 12
        Me.lblShipPrice2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipRating1
        '
        Me.lblShipRating1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipRating1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipRating1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipRating1.Location = New System.Drawing.Point(319, 59)
        Me.lblShipRating1.Name = "lblShipRating1"
        Me.lblShipRating1.Size = New System.Drawing.Size(63, 22)
        Me.lblShipRating1.TabIndex = 11
        Me.lblShipRating1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblShipCondition1
        '
        Me.lblShipCondition1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipCondition1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipCondition1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipCondition1.Location = New System.Drawing.Point(194, 59)
        Me.lblShipCondition1.Name = "lblShipCondition1"
        Me.lblShipCondition1.Size = New System.Drawing.Size(120, 22)
        Me.lblShipCondition1.TabIndex = 10
        Me.lblShipCondition1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipPrice1
        '
        Me.lblShipPrice1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblShipPrice1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipPrice1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipPrice1.Location = New System.Drawing.Point(14, 59)
        Me.lblShipPrice1.Name = "lblShipPrice1"
        Me.lblShipPrice1.Size = New System.Drawing.Size(174, 22)
        Me.lblShipPrice1.TabIndex = 9
        Me.lblShipPrice1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipRating
        '
        Me.lblShipRating.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblShipRating.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipRating.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipRating.Location = New System.Drawing.Point(319, 40)
        Me.lblShipRating.Name = "lblShipRating"
        Me.lblShipRating.Size = New System.Drawing.Size(63, 16)
        Me.lblShipRating.TabIndex = 8
        Me.lblShipRating.Text = "評価数"
        Me.lblShipRating.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipCondition
        '
        Me.lblShipCondition.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblShipCondition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipCondition.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipCondition.Location = New System.Drawing.Point(194, 40)
        Me.lblShipCondition.Name = "lblShipCondition"
        Me.lblShipCondition.Size = New System.Drawing.Size(120, 16)
        Me.lblShipCondition.TabIndex = 7
        Me.lblShipCondition.Text = "状　　態"
        Me.lblShipCondition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShipPrice
        '
        Me.lblShipPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblShipPrice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblShipPrice.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShipPrice.Location = New System.Drawing.Point(14, 40)
        Me.lblShipPrice.Name = "lblShipPrice"
        Me.lblShipPrice.Size = New System.Drawing.Size(174, 16)
        Me.lblShipPrice.TabIndex = 6
        Me.lblShipPrice.Text = "価　格"
        Me.lblShipPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtTotalUsed
        '
        Me.txtTotalUsed.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtTotalUsed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTotalUsed.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTotalUsed.Location = New System.Drawing.Point(67, 18)
        Me.txtTotalUsed.Name = "txtTotalUsed"
        Me.txtTotalUsed.Size = New System.Drawing.Size(48, 20)
        Me.txtTotalUsed.TabIndex = 5
        Me.txtTotalUsed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalUsed
        '
        Me.lblTotalUsed.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblTotalUsed.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTotalUsed.Location = New System.Drawing.Point(11, 18)
        Me.lblTotalUsed.Name = "lblTotalUsed"
        Me.lblTotalUsed.Size = New System.Drawing.Size(52, 20)
        Me.lblTotalUsed.TabIndex = 4
        Me.lblTotalUsed.Text = "総出品"
        Me.lblTotalUsed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtASIN
        '
        Me.txtASIN.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtASIN.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtASIN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtASIN.Location = New System.Drawing.Point(603, 115)
        Me.txtASIN.Name = "txtASIN"
        Me.txtASIN.Size = New System.Drawing.Size(112, 24)
        Me.txtASIN.TabIndex = 5
        Me.txtASIN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLowestUsedPrice
        '
        Me.lblLowestUsedPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblLowestUsedPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLowestUsedPrice.Location = New System.Drawing.Point(521, 115)
        Me.lblLowestUsedPrice.Name = "lblLowestUsedPrice"
        Me.lblLowestUsedPrice.Size = New System.Drawing.Size(72, 23)
        Me.lblLowestUsedPrice.TabIndex = 4
        Me.lblLowestUsedPrice.Text = "ASIN"
        Me.lblLowestUsedPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnYAuction
        '
        Me.btnYAuction.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.btnYAuction.Controls.Add(Me.btnDangerous)
        Me.btnYAuction.Controls.Add(Me.cmbShipGroup)
        Me.btnYAuction.Controls.Add(Me.Label10)
        Me.btnYAuction.Controls.Add(Me.chkCod)
        Me.btnYAuction.Controls.Add(Me.chkCvs)
        Me.btnYAuction.Controls.Add(Me.lblYenn)
        Me.btnYAuction.Controls.Add(Me.txtShippingPrice)
        Me.btnYAuction.Controls.Add(Me.lblShippingPrice)
        Me.btnYAuction.Controls.Add(Me.numQuantity)
        Me.btnYAuction.Controls.Add(Me.txtHighPrice)
        Me.btnYAuction.Controls.Add(Me.Label5)
        Me.btnYAuction.Controls.Add(Me.txtHelp10)
        Me.btnYAuction.Controls.Add(Me.txtLowPrice)
        Me.btnYAuction.Controls.Add(Me.txtHelp9)
        Me.btnYAuction.Controls.Add(Me.lblCommentHelp)
        Me.btnYAuction.Controls.Add(Me.txtHelp8)
        Me.btnYAuction.Controls.Add(Me.Label4)
        Me.btnYAuction.Controls.Add(Me.btnHelp10)
        Me.btnYAuction.Controls.Add(Me.txtHelp1)
        Me.btnYAuction.Controls.Add(Me.txtHelp7)
        Me.btnYAuction.Controls.Add(Me.cmbOverSeaDeliv)
        Me.btnYAuction.Controls.Add(Me.txtHelp6)
        Me.btnYAuction.Controls.Add(Me.btnHelp9)
        Me.btnYAuction.Controls.Add(Me.btnCommentCls)
        Me.btnYAuction.Controls.Add(Me.btnHelp8)
        Me.btnYAuction.Controls.Add(Me.btnHelp1)
        Me.btnYAuction.Controls.Add(Me.btnHelp7)
        Me.btnYAuction.Controls.Add(Me.cmbChange)
        Me.btnYAuction.Controls.Add(Me.btnHelp6)
        Me.btnYAuction.Controls.Add(Me.lblChange)
        Me.btnYAuction.Controls.Add(Me.txtPrice)
        Me.btnYAuction.Controls.Add(Me.txtHelp2)
        Me.btnYAuction.Controls.Add(Me.txtComment)
        Me.btnYAuction.Controls.Add(Me.txtBuyPrice)
        Me.btnYAuction.Controls.Add(Me.txtISBN)
        Me.btnYAuction.Controls.Add(Me.txtHelp5)
        Me.btnYAuction.Controls.Add(Me.txtSKU)
        Me.btnYAuction.Controls.Add(Me.btnHelp2)
        Me.btnYAuction.Controls.Add(Me.lblPrice)
        Me.btnYAuction.Controls.Add(Me.txtHelp4)
        Me.btnYAuction.Controls.Add(Me.lblComment)
        Me.btnYAuction.Controls.Add(Me.cmbCondition)
        Me.btnYAuction.Controls.Add(Me.txtHelp3)
        Me.btnYAuction.Controls.Add(Me.lblCondition)
        Me.btnYAuction.Controls.Add(Me.btnHelp3)
        Me.btnYAuction.Controls.Add(Me.lblQuantity)
        Me.btnYAuction.Controls.Add(Me.btnHelp4)
        Me.btnYAuction.Controls.Add(Me.lblBuyPrice)
        Me.btnYAuction.Controls.Add(Me.btnSearch)
        Me.btnYAuction.Controls.Add(Me.btnHelp5)
        Me.btnYAuction.Controls.Add(Me.lblISBN)
        Me.btnYAuction.Controls.Add(Me.lblSKU)
        Me.btnYAuction.Controls.Add(Me.lblOverSeaDeliv)
        Me.btnYAuction.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnYAuction.Location = New System.Drawing.Point(8, 387)
        Me.btnYAuction.Name = "btnYAuction"
        Me.btnYAuction.Size = New System.Drawing.Size(1004, 235)
        Me.btnYAuction.TabIndex = 1
        Me.btnYAuction.TabStop = False
        Me.btnYAuction.Text = "  [詳細登録]  "
        '
        'btnDangerous
        '
        Me.btnDangerous.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDangerous.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDangerous.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDangerous.ForeColor = System.Drawing.Color.Black
        Me.btnDangerous.Location = New System.Drawing.Point(899, 20)
        Me.btnDangerous.Name = "btnDangerous"
        Me.btnDangerous.Size = New System.Drawing.Size(96, 26)
        Me.btnDangerous.TabIndex = 33
        Me.btnDangerous.Text = "危険物情報"
        Me.btnDangerous.UseVisualStyleBackColor = False
        '
        'cmbShipGroup
        '
        Me.cmbShipGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShipGroup.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbShipGroup.Items.AddRange(New Object() {"１１　国内発送のみ配送可", "１２　アジア全域に配送可", "１３　アジア、北米、ヨーロッパ全域に配送可", "１４　海外全域に配送可"})
        Me.cmbShipGroup.Location = New System.Drawing.Point(430, 205)
        Me.cmbShipGroup.Name = "cmbShipGroup"
        Me.cmbShipGroup.Size = New System.Drawing.Size(218, 21)
        Me.cmbShipGroup.TabIndex = 26
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(345, 203)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 23)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "配送パターン"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkCod
        '
        Me.chkCod.AutoSize = True
        Me.chkCod.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCod.Location = New System.Drawing.Point(654, 41)
        Me.chkCod.Name = "chkCod"
        Me.chkCod.Size = New System.Drawing.Size(142, 19)
        Me.chkCod.TabIndex = 32
        Me.chkCod.Text = "代引き決済対象外"
        Me.chkCod.UseVisualStyleBackColor = True
        '
        'chkCvs
        '
        Me.chkCvs.AutoSize = True
        Me.chkCvs.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCvs.Location = New System.Drawing.Point(654, 20)
        Me.chkCvs.Name = "chkCvs"
        Me.chkCvs.Size = New System.Drawing.Size(144, 19)
        Me.chkCvs.TabIndex = 31
        Me.chkCvs.Text = "コンビニ決済対象外"
        Me.chkCvs.UseVisualStyleBackColor = True
        '
        'lblYenn
        '
        Me.lblYenn.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblYenn.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblYenn.Location = New System.Drawing.Point(1086, 35)
        Me.lblYenn.Name = "lblYenn"
        Me.lblYenn.Size = New System.Drawing.Size(24, 23)
        Me.lblYenn.TabIndex = 50
        Me.lblYenn.Text = "円"
        Me.lblYenn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtShippingPrice
        '
        Me.txtShippingPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtShippingPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShippingPrice.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtShippingPrice.Location = New System.Drawing.Point(581, 19)
        Me.txtShippingPrice.Name = "txtShippingPrice"
        Me.txtShippingPrice.Size = New System.Drawing.Size(65, 22)
        Me.txtShippingPrice.TabIndex = 30
        Me.txtShippingPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblShippingPrice
        '
        Me.lblShippingPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblShippingPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShippingPrice.Location = New System.Drawing.Point(486, 18)
        Me.lblShippingPrice.Name = "lblShippingPrice"
        Me.lblShippingPrice.Size = New System.Drawing.Size(104, 23)
        Me.lblShippingPrice.TabIndex = 29
        Me.lblShippingPrice.Text = "配送料（関東）"
        Me.lblShippingPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'numQuantity
        '
        Me.numQuantity.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numQuantity.Location = New System.Drawing.Point(271, 205)
        Me.numQuantity.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numQuantity.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numQuantity.Name = "numQuantity"
        Me.numQuantity.Size = New System.Drawing.Size(68, 22)
        Me.numQuantity.TabIndex = 24
        Me.numQuantity.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtHighPrice
        '
        Me.txtHighPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHighPrice.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHighPrice.Location = New System.Drawing.Point(384, 118)
        Me.txtHighPrice.Name = "txtHighPrice"
        Me.txtHighPrice.Size = New System.Drawing.Size(96, 22)
        Me.txtHighPrice.TabIndex = 16
        Me.txtHighPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(253, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(138, 23)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "価格最適化上限価格"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtHelp10
        '
        Me.txtHelp10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp10.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp10.Location = New System.Drawing.Point(784, 176)
        Me.txtHelp10.Name = "txtHelp10"
        Me.txtHelp10.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp10.TabIndex = 54
        Me.txtHelp10.TabStop = False
        '
        'txtLowPrice
        '
        Me.txtLowPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLowPrice.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtLowPrice.Location = New System.Drawing.Point(140, 118)
        Me.txtLowPrice.Name = "txtLowPrice"
        Me.txtLowPrice.Size = New System.Drawing.Size(108, 22)
        Me.txtLowPrice.TabIndex = 14
        Me.txtLowPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtHelp9
        '
        Me.txtHelp9.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp9.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp9.Location = New System.Drawing.Point(784, 152)
        Me.txtHelp9.Name = "txtHelp9"
        Me.txtHelp9.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp9.TabIndex = 52
        Me.txtHelp9.TabStop = False
        '
        'lblCommentHelp
        '
        Me.lblCommentHelp.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblCommentHelp.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCommentHelp.Location = New System.Drawing.Point(486, 55)
        Me.lblCommentHelp.Name = "lblCommentHelp"
        Me.lblCommentHelp.Size = New System.Drawing.Size(126, 23)
        Me.lblCommentHelp.TabIndex = 34
        Me.lblCommentHelp.Text = "コメント補助入力"
        Me.lblCommentHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtHelp8
        '
        Me.txtHelp8.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp8.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp8.Location = New System.Drawing.Point(784, 128)
        Me.txtHelp8.Name = "txtHelp8"
        Me.txtHelp8.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp8.TabIndex = 50
        Me.txtHelp8.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 116)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 23)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "価格最適化下限価格"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnHelp10
        '
        Me.btnHelp10.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp10.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp10.ForeColor = System.Drawing.Color.Black
        Me.btnHelp10.Location = New System.Drawing.Point(743, 176)
        Me.btnHelp10.Name = "btnHelp10"
        Me.btnHelp10.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp10.TabIndex = 53
        Me.btnHelp10.TabStop = False
        Me.btnHelp10.Text = "Ｆ１０"
        Me.btnHelp10.UseVisualStyleBackColor = False
        '
        'txtHelp1
        '
        Me.txtHelp1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp1.Location = New System.Drawing.Point(527, 81)
        Me.txtHelp1.Name = "txtHelp1"
        Me.txtHelp1.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp1.TabIndex = 36
        Me.txtHelp1.TabStop = False
        '
        'txtHelp7
        '
        Me.txtHelp7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp7.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp7.Location = New System.Drawing.Point(784, 104)
        Me.txtHelp7.Name = "txtHelp7"
        Me.txtHelp7.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp7.TabIndex = 48
        Me.txtHelp7.TabStop = False
        '
        'cmbOverSeaDeliv
        '
        Me.cmbOverSeaDeliv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOverSeaDeliv.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbOverSeaDeliv.Items.AddRange(New Object() {"１１　国内発送のみ配送可", "１２　アジア全域に配送可", "１３　アジア、北米、ヨーロッパ全域に配送可", "１４　海外全域に配送可"})
        Me.cmbOverSeaDeliv.Location = New System.Drawing.Point(731, 206)
        Me.cmbOverSeaDeliv.Name = "cmbOverSeaDeliv"
        Me.cmbOverSeaDeliv.Size = New System.Drawing.Size(264, 21)
        Me.cmbOverSeaDeliv.TabIndex = 28
        '
        'txtHelp6
        '
        Me.txtHelp6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp6.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp6.Location = New System.Drawing.Point(784, 80)
        Me.txtHelp6.Name = "txtHelp6"
        Me.txtHelp6.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp6.TabIndex = 46
        Me.txtHelp6.TabStop = False
        '
        'btnHelp9
        '
        Me.btnHelp9.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp9.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp9.ForeColor = System.Drawing.Color.Black
        Me.btnHelp9.Location = New System.Drawing.Point(743, 152)
        Me.btnHelp9.Name = "btnHelp9"
        Me.btnHelp9.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp9.TabIndex = 51
        Me.btnHelp9.TabStop = False
        Me.btnHelp9.Text = "Ｆ９"
        Me.btnHelp9.UseVisualStyleBackColor = False
        '
        'btnCommentCls
        '
        Me.btnCommentCls.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCommentCls.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCommentCls.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCommentCls.ForeColor = System.Drawing.Color.Black
        Me.btnCommentCls.Location = New System.Drawing.Point(8, 176)
        Me.btnCommentCls.Name = "btnCommentCls"
        Me.btnCommentCls.Size = New System.Drawing.Size(72, 24)
        Me.btnCommentCls.TabIndex = 19
        Me.btnCommentCls.TabStop = False
        Me.btnCommentCls.Text = "コメントクリア"
        Me.btnCommentCls.UseVisualStyleBackColor = False
        '
        'btnHelp8
        '
        Me.btnHelp8.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp8.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp8.ForeColor = System.Drawing.Color.Black
        Me.btnHelp8.Location = New System.Drawing.Point(743, 128)
        Me.btnHelp8.Name = "btnHelp8"
        Me.btnHelp8.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp8.TabIndex = 49
        Me.btnHelp8.TabStop = False
        Me.btnHelp8.Text = "Ｆ８"
        Me.btnHelp8.UseVisualStyleBackColor = False
        '
        'btnHelp1
        '
        Me.btnHelp1.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp1.ForeColor = System.Drawing.Color.Black
        Me.btnHelp1.Location = New System.Drawing.Point(486, 81)
        Me.btnHelp1.Name = "btnHelp1"
        Me.btnHelp1.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp1.TabIndex = 35
        Me.btnHelp1.TabStop = False
        Me.btnHelp1.Text = "Ｆ１"
        Me.btnHelp1.UseVisualStyleBackColor = False
        '
        'btnHelp7
        '
        Me.btnHelp7.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp7.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp7.ForeColor = System.Drawing.Color.Black
        Me.btnHelp7.Location = New System.Drawing.Point(743, 104)
        Me.btnHelp7.Name = "btnHelp7"
        Me.btnHelp7.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp7.TabIndex = 47
        Me.btnHelp7.TabStop = False
        Me.btnHelp7.Text = "Ｆ７"
        Me.btnHelp7.UseVisualStyleBackColor = False
        '
        'cmbChange
        '
        Me.cmbChange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChange.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbChange.Items.AddRange(New Object() {"１．する", "２．しない"})
        Me.cmbChange.Location = New System.Drawing.Point(88, 65)
        Me.cmbChange.Name = "cmbChange"
        Me.cmbChange.Size = New System.Drawing.Size(132, 21)
        Me.cmbChange.TabIndex = 8
        '
        'btnHelp6
        '
        Me.btnHelp6.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp6.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp6.ForeColor = System.Drawing.Color.Black
        Me.btnHelp6.Location = New System.Drawing.Point(743, 80)
        Me.btnHelp6.Name = "btnHelp6"
        Me.btnHelp6.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp6.TabIndex = 45
        Me.btnHelp6.TabStop = False
        Me.btnHelp6.Text = "Ｆ６"
        Me.btnHelp6.UseVisualStyleBackColor = False
        '
        'lblChange
        '
        Me.lblChange.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblChange.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblChange.Location = New System.Drawing.Point(4, 65)
        Me.lblChange.Name = "lblChange"
        Me.lblChange.Size = New System.Drawing.Size(86, 23)
        Me.lblChange.TabIndex = 7
        Me.lblChange.Text = "価格最適化"
        Me.lblChange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtPrice
        '
        Me.txtPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPrice.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPrice.Location = New System.Drawing.Point(88, 41)
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(132, 22)
        Me.txtPrice.TabIndex = 4
        Me.txtPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtHelp2
        '
        Me.txtHelp2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp2.Location = New System.Drawing.Point(527, 105)
        Me.txtHelp2.Name = "txtHelp2"
        Me.txtHelp2.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp2.TabIndex = 38
        Me.txtHelp2.TabStop = False
        '
        'txtComment
        '
        Me.txtComment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtComment.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtComment.Location = New System.Drawing.Point(88, 144)
        Me.txtComment.MaxLength = 670
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Size = New System.Drawing.Size(392, 56)
        Me.txtComment.TabIndex = 20
        '
        'txtBuyPrice
        '
        Me.txtBuyPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBuyPrice.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBuyPrice.Location = New System.Drawing.Point(87, 204)
        Me.txtBuyPrice.Name = "txtBuyPrice"
        Me.txtBuyPrice.Size = New System.Drawing.Size(101, 22)
        Me.txtBuyPrice.TabIndex = 22
        Me.txtBuyPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtISBN
        '
        Me.txtISBN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtISBN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtISBN.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtISBN.Location = New System.Drawing.Point(178, 16)
        Me.txtISBN.MaxLength = 20
        Me.txtISBN.Name = "txtISBN"
        Me.txtISBN.Size = New System.Drawing.Size(230, 22)
        Me.txtISBN.TabIndex = 1
        '
        'txtHelp5
        '
        Me.txtHelp5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp5.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp5.Location = New System.Drawing.Point(527, 177)
        Me.txtHelp5.Name = "txtHelp5"
        Me.txtHelp5.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp5.TabIndex = 44
        Me.txtHelp5.TabStop = False
        '
        'txtSKU
        '
        Me.txtSKU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSKU.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSKU.Location = New System.Drawing.Point(278, 65)
        Me.txtSKU.MaxLength = 40
        Me.txtSKU.Name = "txtSKU"
        Me.txtSKU.Size = New System.Drawing.Size(202, 22)
        Me.txtSKU.TabIndex = 10
        '
        'btnHelp2
        '
        Me.btnHelp2.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp2.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp2.ForeColor = System.Drawing.Color.Black
        Me.btnHelp2.Location = New System.Drawing.Point(486, 105)
        Me.btnHelp2.Name = "btnHelp2"
        Me.btnHelp2.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp2.TabIndex = 37
        Me.btnHelp2.TabStop = False
        Me.btnHelp2.Text = "Ｆ２"
        Me.btnHelp2.UseVisualStyleBackColor = False
        '
        'lblPrice
        '
        Me.lblPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrice.Location = New System.Drawing.Point(8, 39)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(72, 23)
        Me.lblPrice.TabIndex = 3
        Me.lblPrice.Text = "販売金額"
        Me.lblPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtHelp4
        '
        Me.txtHelp4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp4.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp4.Location = New System.Drawing.Point(527, 153)
        Me.txtHelp4.Name = "txtHelp4"
        Me.txtHelp4.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp4.TabIndex = 42
        Me.txtHelp4.TabStop = False
        '
        'lblComment
        '
        Me.lblComment.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblComment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment.Location = New System.Drawing.Point(8, 144)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(72, 23)
        Me.lblComment.TabIndex = 17
        Me.lblComment.Text = "コメント"
        Me.lblComment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbCondition
        '
        Me.cmbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCondition.Items.AddRange(New Object() {"1 ユーズド商品 - ほぼ新品 ", "2 ユーズド商品 - 非常に良い ", "3 ユーズド商品 - 良い ", "4 ユーズド商品 - 可 ", "5 コレクター商品 - ほぼ新品 ", "6 コレクター商品 - 非常に良い ", "7 コレクター商品 - 良い ", "8 コレクター商品 - 可 ", "10 再生品", "11 新品 "})
        Me.cmbCondition.Location = New System.Drawing.Point(88, 91)
        Me.cmbCondition.MaxDropDownItems = 15
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(392, 21)
        Me.cmbCondition.TabIndex = 12
        '
        'txtHelp3
        '
        Me.txtHelp3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHelp3.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtHelp3.Location = New System.Drawing.Point(527, 129)
        Me.txtHelp3.Name = "txtHelp3"
        Me.txtHelp3.Size = New System.Drawing.Size(212, 22)
        Me.txtHelp3.TabIndex = 40
        Me.txtHelp3.TabStop = False
        '
        'lblCondition
        '
        Me.lblCondition.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblCondition.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCondition.Location = New System.Drawing.Point(8, 90)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.Size = New System.Drawing.Size(80, 23)
        Me.lblCondition.TabIndex = 11
        Me.lblCondition.Text = "コンディション"
        Me.lblCondition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnHelp3
        '
        Me.btnHelp3.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp3.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp3.ForeColor = System.Drawing.Color.Black
        Me.btnHelp3.Location = New System.Drawing.Point(486, 129)
        Me.btnHelp3.Name = "btnHelp3"
        Me.btnHelp3.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp3.TabIndex = 39
        Me.btnHelp3.TabStop = False
        Me.btnHelp3.Text = "Ｆ３"
        Me.btnHelp3.UseVisualStyleBackColor = False
        '
        'lblQuantity
        '
        Me.lblQuantity.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblQuantity.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblQuantity.Location = New System.Drawing.Point(194, 204)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(72, 23)
        Me.lblQuantity.TabIndex = 23
        Me.lblQuantity.Text = "出品数量"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnHelp4
        '
        Me.btnHelp4.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp4.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp4.ForeColor = System.Drawing.Color.Black
        Me.btnHelp4.Location = New System.Drawing.Point(486, 153)
        Me.btnHelp4.Name = "btnHelp4"
        Me.btnHelp4.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp4.TabIndex = 41
        Me.btnHelp4.TabStop = False
        Me.btnHelp4.Text = "Ｆ４"
        Me.btnHelp4.UseVisualStyleBackColor = False
        '
        'lblBuyPrice
        '
        Me.lblBuyPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblBuyPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBuyPrice.Location = New System.Drawing.Point(10, 203)
        Me.lblBuyPrice.Name = "lblBuyPrice"
        Me.lblBuyPrice.Size = New System.Drawing.Size(72, 23)
        Me.lblBuyPrice.TabIndex = 21
        Me.lblBuyPrice.Text = "仕入金額"
        Me.lblBuyPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSearch.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.Black
        Me.btnSearch.Location = New System.Drawing.Point(415, 16)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(65, 26)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "検　索"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'btnHelp5
        '
        Me.btnHelp5.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHelp5.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp5.ForeColor = System.Drawing.Color.Black
        Me.btnHelp5.Location = New System.Drawing.Point(486, 177)
        Me.btnHelp5.Name = "btnHelp5"
        Me.btnHelp5.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp5.TabIndex = 43
        Me.btnHelp5.TabStop = False
        Me.btnHelp5.Text = "Ｆ５"
        Me.btnHelp5.UseVisualStyleBackColor = False
        '
        'lblISBN
        '
        Me.lblISBN.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblISBN.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblISBN.Location = New System.Drawing.Point(10, 14)
        Me.lblISBN.Name = "lblISBN"
        Me.lblISBN.Size = New System.Drawing.Size(176, 23)
        Me.lblISBN.TabIndex = 0
        Me.lblISBN.Text = "ISBN/ASIN/JAN/ProductNo"
        Me.lblISBN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSKU
        '
        Me.lblSKU.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSKU.Location = New System.Drawing.Point(230, 64)
        Me.lblSKU.Name = "lblSKU"
        Me.lblSKU.Size = New System.Drawing.Size(50, 23)
        Me.lblSKU.TabIndex = 9
        Me.lblSKU.Text = "SKU"
        Me.lblSKU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOverSeaDeliv
        '
        Me.lblOverSeaDeliv.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblOverSeaDeliv.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOverSeaDeliv.Location = New System.Drawing.Point(651, 204)
        Me.lblOverSeaDeliv.Name = "lblOverSeaDeliv"
        Me.lblOverSeaDeliv.Size = New System.Drawing.Size(88, 23)
        Me.lblOverSeaDeliv.TabIndex = 27
        Me.lblOverSeaDeliv.Text = "海外発送"
        Me.lblOverSeaDeliv.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPrev
        '
        Me.btnPrev.BackColor = System.Drawing.Color.Gainsboro
        Me.btnPrev.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrev.Enabled = False
        Me.btnPrev.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrev.ForeColor = System.Drawing.Color.Black
        Me.btnPrev.Location = New System.Drawing.Point(8, 630)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(50, 30)
        Me.btnPrev.TabIndex = 3
        Me.btnPrev.TabStop = False
        Me.btnPrev.Text = "前"
        Me.btnPrev.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNext.Enabled = False
        Me.btnNext.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNext.ForeColor = System.Drawing.Color.Black
        Me.btnNext.Location = New System.Drawing.Point(64, 630)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(50, 30)
        Me.btnNext.TabIndex = 4
        Me.btnNext.TabStop = False
        Me.btnNext.Text = "後"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnEnvirionment
        '
        Me.btnEnvirionment.BackColor = System.Drawing.Color.Gainsboro
        Me.btnEnvirionment.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEnvirionment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnvirionment.ForeColor = System.Drawing.Color.Black
        Me.btnEnvirionment.Location = New System.Drawing.Point(664, 635)
        Me.btnEnvirionment.Name = "btnEnvirionment"
        Me.btnEnvirionment.Size = New System.Drawing.Size(83, 24)
        Me.btnEnvirionment.TabIndex = 8
        Me.btnEnvirionment.TabStop = False
        Me.btnEnvirionment.Text = "情報設定"
        Me.btnEnvirionment.UseVisualStyleBackColor = False
        '
        'btnCls
        '
        Me.btnCls.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCls.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCls.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCls.ForeColor = System.Drawing.Color.Black
        Me.btnCls.Location = New System.Drawing.Point(252, 635)
        Me.btnCls.Name = "btnCls"
        Me.btnCls.Size = New System.Drawing.Size(90, 24)
        Me.btnCls.TabIndex = 5
        Me.btnCls.TabStop = False
        Me.btnCls.Text = "削除(F11)"
        Me.btnCls.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(415, 630)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(90, 30)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "保存(F12)"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnBatchExhibit
        '
        Me.btnBatchExhibit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBatchExhibit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBatchExhibit.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBatchExhibit.ForeColor = System.Drawing.Color.Black
        Me.btnBatchExhibit.Location = New System.Drawing.Point(532, 630)
        Me.btnBatchExhibit.Name = "btnBatchExhibit"
        Me.btnBatchExhibit.Size = New System.Drawing.Size(90, 30)
        Me.btnBatchExhibit.TabIndex = 7
        Me.btnBatchExhibit.TabStop = False
        Me.btnBatchExhibit.Text = "一括出品"
        Me.btnBatchExhibit.UseVisualStyleBackColor = False
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(909, 630)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(90, 30)
        Me.btnQuit.TabIndex = 10
        Me.btnQuit.TabStop = False
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'lblProcCont
        '
        Me.lblProcCont.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblProcCont.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProcCont.Location = New System.Drawing.Point(120, 635)
        Me.lblProcCont.Name = "lblProcCont"
        Me.lblProcCont.Size = New System.Drawing.Size(126, 23)
        Me.lblProcCont.TabIndex = 2
        Me.lblProcCont.Text = "ページ"
        Me.lblProcCont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSymerenSave
        '
        Me.btnSymerenSave.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSymerenSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSymerenSave.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSymerenSave.ForeColor = System.Drawing.Color.Black
        Me.btnSymerenSave.Location = New System.Drawing.Point(770, 635)
        Me.btnSymerenSave.Name = "btnSymerenSave"
        Me.btnSymerenSave.Size = New System.Drawing.Size(80, 24)
        Me.btnSymerenSave.TabIndex = 9
        Me.btnSymerenSave.TabStop = False
        Me.btnSymerenSave.Text = "商品登録"
        Me.btnSymerenSave.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(8, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(730, 181)
        Me.TabControl1.TabIndex = 13
        Me.TabControl1.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage1.Controls.Add(Me.lblPublicationDate)
        Me.TabPage1.Controls.Add(Me.lblPublisher)
        Me.TabPage1.Controls.Add(Me.lblOldMagazine)
        Me.TabPage1.Controls.Add(Me.lblBigProduct)
        Me.TabPage1.Controls.Add(Me.txtCategory)
        Me.TabPage1.Controls.Add(Me.txtAuthor)
        Me.TabPage1.Controls.Add(Me.txtPublicationDate)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtTitle)
        Me.TabPage1.Controls.Add(Me.lblShip)
        Me.TabPage1.Controls.Add(Me.txtSalesRank)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.lblAuthor)
        Me.TabPage1.Controls.Add(Me.lblTitle)
        Me.TabPage1.Controls.Add(Me.txtFormattedPrice)
        Me.TabPage1.Controls.Add(Me.txtShipStatus)
        Me.TabPage1.Controls.Add(Me.lblSalesRank)
        Me.TabPage1.Controls.Add(Me.lblFormattedPrice)
        Me.TabPage1.Controls.Add(Me.txtPublisher)
        Me.TabPage1.Controls.Add(Me.txtASIN)
        Me.TabPage1.Controls.Add(Me.lblLowestUsedPrice)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(722, 152)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "基本情報"
        '
        'lblOldMagazine
        '
        Me.lblOldMagazine.AutoSize = True
        Me.lblOldMagazine.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOldMagazine.ForeColor = System.Drawing.Color.Red
        Me.lblOldMagazine.Location = New System.Drawing.Point(9, 118)
        Me.lblOldMagazine.Name = "lblOldMagazine"
        Me.lblOldMagazine.Size = New System.Drawing.Size(73, 15)
        Me.lblOldMagazine.TabIndex = 72
        Me.lblOldMagazine.Text = "10年経過"
        Me.lblOldMagazine.Visible = False
        '
        'lblBigProduct
        '
        Me.lblBigProduct.AutoSize = True
        Me.lblBigProduct.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBigProduct.ForeColor = System.Drawing.Color.Red
        Me.lblBigProduct.Location = New System.Drawing.Point(86, 118)
        Me.lblBigProduct.Name = "lblBigProduct"
        Me.lblBigProduct.Size = New System.Drawing.Size(71, 15)
        Me.lblBigProduct.TabIndex = 71
        Me.lblBigProduct.Text = "大型商品"
        Me.lblBigProduct.Visible = False
        '
        'frmSyuppin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(1025, 668)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnSymerenSave)
        Me.Controls.Add(Me.lblProcCont)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.picBook)
        Me.Controls.Add(Me.btnBatchExhibit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCls)
        Me.Controls.Add(Me.btnEnvirionment)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.btnYAuction)
        Me.Controls.Add(Me.grpGoodsExhibit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSyuppin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "商品出品"
        CType(Me.picBook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpGoodsExhibit.ResumeLayout(False)
        Me.grpGoodsExhibit.PerformLayout()
        Me.btnYAuction.ResumeLayout(False)
        Me.btnYAuction.PerformLayout()
        CType(Me.numQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
