Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKensaku
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKensaku))
        Me.grbSearch = New System.Windows.Forms.GroupBox()
        Me.rdoJAN = New System.Windows.Forms.RadioButton()
        Me.txtJAN = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdoAll = New System.Windows.Forms.RadioButton()
        Me.rdoSyuppinsyuryo = New System.Windows.Forms.RadioButton()
        Me.rdoSyuppintyu = New System.Windows.Forms.RadioButton()
        Me.lstResult = New System.Windows.Forms.ListBox()
        Me.rdoTitle = New System.Windows.Forms.RadioButton()
        Me.rdoID = New System.Windows.Forms.RadioButton()
        Me.rdoSKU = New System.Windows.Forms.RadioButton()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.rdoISBN = New System.Windows.Forms.RadioButton()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtSKU = New System.Windows.Forms.TextBox()
        Me.txtISBN = New System.Windows.Forms.TextBox()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnExhibit = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.grbResult = New System.Windows.Forms.GroupBox()
        Me.cmbShipGroup = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.cmbCvsCod = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.cmbFBA = New System.Windows.Forms.ComboBox()
        Me.txtShippingPrice = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtCategory = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtFNSKU = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtLowPrice = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtHighPrice = New System.Windows.Forms.TextBox()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtExhibitID = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtPriceUpdate = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtResultTitle = New System.Windows.Forms.TextBox()
        Me.txtResultSKU = New System.Windows.Forms.TextBox()
        Me.txtResultID = New System.Windows.Forms.TextBox()
        Me.txtResultISBN = New System.Windows.Forms.TextBox()
        Me.txtCurrengRanking = New System.Windows.Forms.TextBox()
        Me.txtExhibitRanking = New System.Windows.Forms.TextBox()
        Me.txtExhibitDay = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtBuyPrice = New System.Windows.Forms.TextBox()
        Me.txtExhibitPrice = New System.Windows.Forms.TextBox()
        Me.txtIDType = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblGoodsID = New System.Windows.Forms.Label()
        Me.lblBuyPrice = New System.Windows.Forms.Label()
        Me.cmbCondition = New System.Windows.Forms.ComboBox()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.lblPrice = New System.Windows.Forms.Label()
        Me.cmbOverSeaDeliv = New System.Windows.Forms.ComboBox()
        Me.cmbResultChgPrice = New System.Windows.Forms.ComboBox()
        Me.txtResultComment = New System.Windows.Forms.TextBox()
        Me.lblResultComment = New System.Windows.Forms.Label()
        Me.lblResultCondition = New System.Windows.Forms.Label()
        Me.lblResultSKU = New System.Windows.Forms.Label()
        Me.lblResultISBN = New System.Windows.Forms.Label()
        Me.lblResultSelPrice = New System.Windows.Forms.Label()
        Me.lblResultChgPrice = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAmazon = New System.Windows.Forms.Button()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.txtPriceHistory = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtPurchaseDay = New System.Windows.Forms.TextBox()
        Me.txtSalesPrice = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnCansel = New System.Windows.Forms.Button()
        Me.btnPriceHistory = New System.Windows.Forms.Button()
        Me.btnProcRecHistory = New System.Windows.Forms.Button()
        Me.grbSearch.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grbResult.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbSearch
        '
        Me.grbSearch.Controls.Add(Me.rdoJAN)
        Me.grbSearch.Controls.Add(Me.txtJAN)
        Me.grbSearch.Controls.Add(Me.GroupBox5)
        Me.grbSearch.Controls.Add(Me.lstResult)
        Me.grbSearch.Controls.Add(Me.rdoTitle)
        Me.grbSearch.Controls.Add(Me.rdoID)
        Me.grbSearch.Controls.Add(Me.rdoSKU)
        Me.grbSearch.Controls.Add(Me.txtID)
        Me.grbSearch.Controls.Add(Me.rdoISBN)
        Me.grbSearch.Controls.Add(Me.btnSearch)
        Me.grbSearch.Controls.Add(Me.txtTitle)
        Me.grbSearch.Controls.Add(Me.txtSKU)
        Me.grbSearch.Controls.Add(Me.txtISBN)
        Me.grbSearch.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grbSearch.Location = New System.Drawing.Point(8, 3)
        Me.grbSearch.Name = "grbSearch"
        Me.grbSearch.Size = New System.Drawing.Size(680, 127)
        Me.grbSearch.TabIndex = 0
        Me.grbSearch.TabStop = False
        Me.grbSearch.Text = "  [検索項目]  "
        '
        'rdoJAN
        '
        Me.rdoJAN.Checked = True
        Me.rdoJAN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoJAN.Location = New System.Drawing.Point(88, 14)
        Me.rdoJAN.Name = "rdoJAN"
        Me.rdoJAN.Size = New System.Drawing.Size(100, 24)
        Me.rdoJAN.TabIndex = 8
        Me.rdoJAN.TabStop = True
        Me.rdoJAN.Text = "JAN"
        '
        'txtJAN
        '
        Me.txtJAN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtJAN.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtJAN.Location = New System.Drawing.Point(192, 13)
        Me.txtJAN.Name = "txtJAN"
        Me.txtJAN.Size = New System.Drawing.Size(160, 22)
        Me.txtJAN.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rdoAll)
        Me.GroupBox5.Controls.Add(Me.rdoSyuppinsyuryo)
        Me.GroupBox5.Controls.Add(Me.rdoSyuppintyu)
        Me.GroupBox5.Location = New System.Drawing.Point(5, 48)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(77, 69)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        '
        'rdoAll
        '
        Me.rdoAll.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoAll.Location = New System.Drawing.Point(3, 8)
        Me.rdoAll.Name = "rdoAll"
        Me.rdoAll.Size = New System.Drawing.Size(68, 24)
        Me.rdoAll.TabIndex = 5
        Me.rdoAll.Text = "全件"
        '
        'rdoSyuppinsyuryo
        '
        Me.rdoSyuppinsyuryo.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSyuppinsyuryo.Location = New System.Drawing.Point(3, 47)
        Me.rdoSyuppinsyuryo.Name = "rdoSyuppinsyuryo"
        Me.rdoSyuppinsyuryo.Size = New System.Drawing.Size(70, 20)
        Me.rdoSyuppinsyuryo.TabIndex = 7
        Me.rdoSyuppinsyuryo.Text = "出品終了"
        '
        'rdoSyuppintyu
        '
        Me.rdoSyuppintyu.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSyuppintyu.Location = New System.Drawing.Point(3, 27)
        Me.rdoSyuppintyu.Name = "rdoSyuppintyu"
        Me.rdoSyuppintyu.Size = New System.Drawing.Size(68, 24)
        Me.rdoSyuppintyu.TabIndex = 6
        Me.rdoSyuppintyu.Text = "出品中"
        '
        'lstResult
        '
        Me.lstResult.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstResult.HorizontalScrollbar = True
        Me.lstResult.ItemHeight = 15
        Me.lstResult.Location = New System.Drawing.Point(360, 10)
        Me.lstResult.Name = "lstResult"
        Me.lstResult.Size = New System.Drawing.Size(312, 109)
        Me.lstResult.TabIndex = 7
        '
        'rdoTitle
        '
        Me.rdoTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoTitle.Location = New System.Drawing.Point(88, 101)
        Me.rdoTitle.Name = "rdoTitle"
        Me.rdoTitle.Size = New System.Drawing.Size(100, 21)
        Me.rdoTitle.TabIndex = 12
        Me.rdoTitle.Text = "タイトル"
        '
        'rdoID
        '
        Me.rdoID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoID.Location = New System.Drawing.Point(88, 79)
        Me.rdoID.Name = "rdoID"
        Me.rdoID.Size = New System.Drawing.Size(100, 24)
        Me.rdoID.TabIndex = 11
        Me.rdoID.Text = "商品ＩＤ"
        '
        'rdoSKU
        '
        Me.rdoSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSKU.Location = New System.Drawing.Point(88, 57)
        Me.rdoSKU.Name = "rdoSKU"
        Me.rdoSKU.Size = New System.Drawing.Size(100, 24)
        Me.rdoSKU.TabIndex = 10
        Me.rdoSKU.Text = "SKU"
        '
        'txtID
        '
        Me.txtID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtID.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtID.Location = New System.Drawing.Point(192, 79)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(160, 22)
        Me.txtID.TabIndex = 3
        '
        'rdoISBN
        '
        Me.rdoISBN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoISBN.Location = New System.Drawing.Point(88, 35)
        Me.rdoISBN.Name = "rdoISBN"
        Me.rdoISBN.Size = New System.Drawing.Size(100, 24)
        Me.rdoISBN.TabIndex = 9
        Me.rdoISBN.Text = "ISBN(ASIN)"
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSearch.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(11, 19)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(65, 28)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'txtTitle
        '
        Me.txtTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTitle.Location = New System.Drawing.Point(192, 101)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(160, 22)
        Me.txtTitle.TabIndex = 4
        '
        'txtSKU
        '
        Me.txtSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSKU.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSKU.Location = New System.Drawing.Point(192, 57)
        Me.txtSKU.Name = "txtSKU"
        Me.txtSKU.Size = New System.Drawing.Size(160, 22)
        Me.txtSKU.TabIndex = 2
        '
        'txtISBN
        '
        Me.txtISBN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtISBN.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtISBN.Location = New System.Drawing.Point(192, 35)
        Me.txtISBN.Name = "txtISBN"
        Me.txtISBN.Size = New System.Drawing.Size(160, 22)
        Me.txtISBN.TabIndex = 1
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(936, 518)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(70, 30)
        Me.btnQuit.TabIndex = 8
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'btnExhibit
        '
        Me.btnExhibit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnExhibit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExhibit.Enabled = False
        Me.btnExhibit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExhibit.ForeColor = System.Drawing.Color.Black
        Me.btnExhibit.Location = New System.Drawing.Point(142, 16)
        Me.btnExhibit.Name = "btnExhibit"
        Me.btnExhibit.Size = New System.Drawing.Size(177, 24)
        Me.btnExhibit.TabIndex = 0
        Me.btnExhibit.Text = "Amazon・せど楽に反映"
        Me.btnExhibit.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelete.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.Black
        Me.btnDelete.Location = New System.Drawing.Point(169, 518)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 24)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "商品削除"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'grbResult
        '
        Me.grbResult.Controls.Add(Me.cmbShipGroup)
        Me.grbResult.Controls.Add(Me.Label30)
        Me.grbResult.Controls.Add(Me.cmbCvsCod)
        Me.grbResult.Controls.Add(Me.Label28)
        Me.grbResult.Controls.Add(Me.cmbFBA)
        Me.grbResult.Controls.Add(Me.txtShippingPrice)
        Me.grbResult.Controls.Add(Me.Label27)
        Me.grbResult.Controls.Add(Me.txtCategory)
        Me.grbResult.Controls.Add(Me.Label26)
        Me.grbResult.Controls.Add(Me.txtFNSKU)
        Me.grbResult.Controls.Add(Me.Label20)
        Me.grbResult.Controls.Add(Me.Label25)
        Me.grbResult.Controls.Add(Me.txtLowPrice)
        Me.grbResult.Controls.Add(Me.Label22)
        Me.grbResult.Controls.Add(Me.txtHighPrice)
        Me.grbResult.Controls.Add(Me.txtQuantity)
        Me.grbResult.Controls.Add(Me.Label23)
        Me.grbResult.Controls.Add(Me.Label24)
        Me.grbResult.Controls.Add(Me.txtExhibitID)
        Me.grbResult.Controls.Add(Me.Label19)
        Me.grbResult.Controls.Add(Me.txtPriceUpdate)
        Me.grbResult.Controls.Add(Me.Label15)
        Me.grbResult.Controls.Add(Me.txtResultTitle)
        Me.grbResult.Controls.Add(Me.txtResultSKU)
        Me.grbResult.Controls.Add(Me.txtResultID)
        Me.grbResult.Controls.Add(Me.txtResultISBN)
        Me.grbResult.Controls.Add(Me.txtCurrengRanking)
        Me.grbResult.Controls.Add(Me.txtExhibitRanking)
        Me.grbResult.Controls.Add(Me.txtExhibitDay)
        Me.grbResult.Controls.Add(Me.Label3)
        Me.grbResult.Controls.Add(Me.txtBuyPrice)
        Me.grbResult.Controls.Add(Me.txtExhibitPrice)
        Me.grbResult.Controls.Add(Me.txtIDType)
        Me.grbResult.Controls.Add(Me.Label10)
        Me.grbResult.Controls.Add(Me.Label6)
        Me.grbResult.Controls.Add(Me.Label4)
        Me.grbResult.Controls.Add(Me.Label2)
        Me.grbResult.Controls.Add(Me.lblGoodsID)
        Me.grbResult.Controls.Add(Me.lblBuyPrice)
        Me.grbResult.Controls.Add(Me.cmbCondition)
        Me.grbResult.Controls.Add(Me.txtPrice)
        Me.grbResult.Controls.Add(Me.lblPrice)
        Me.grbResult.Controls.Add(Me.cmbOverSeaDeliv)
        Me.grbResult.Controls.Add(Me.cmbResultChgPrice)
        Me.grbResult.Controls.Add(Me.txtResultComment)
        Me.grbResult.Controls.Add(Me.lblResultComment)
        Me.grbResult.Controls.Add(Me.lblResultCondition)
        Me.grbResult.Controls.Add(Me.lblResultSKU)
        Me.grbResult.Controls.Add(Me.lblResultISBN)
        Me.grbResult.Controls.Add(Me.lblResultSelPrice)
        Me.grbResult.Controls.Add(Me.lblResultChgPrice)
        Me.grbResult.Controls.Add(Me.Label1)
        Me.grbResult.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grbResult.Location = New System.Drawing.Point(8, 134)
        Me.grbResult.Name = "grbResult"
        Me.grbResult.Size = New System.Drawing.Size(998, 368)
        Me.grbResult.TabIndex = 2
        Me.grbResult.TabStop = False
        Me.grbResult.Text = "  [商品情報]  "
        '
        'cmbShipGroup
        '
        Me.cmbShipGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShipGroup.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbShipGroup.Items.AddRange(New Object() {"自己発送", "FBA"})
        Me.cmbShipGroup.Location = New System.Drawing.Point(570, 131)
        Me.cmbShipGroup.Name = "cmbShipGroup"
        Me.cmbShipGroup.Size = New System.Drawing.Size(245, 23)
        Me.cmbShipGroup.TabIndex = 1010
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label30.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label30.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label30.ForeColor = System.Drawing.Color.Black
        Me.Label30.Location = New System.Drawing.Point(397, 132)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(94, 23)
        Me.Label30.TabIndex = 1011
        Me.Label30.Text = "配送パターン"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbCvsCod
        '
        Me.cmbCvsCod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCvsCod.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCvsCod.Items.AddRange(New Object() {"0　なし", "1　コンビニ決済対象外", "2　代引き決済対象外", "3　コンビニ決済対象外,　代引き決済対象外"})
        Me.cmbCvsCod.Location = New System.Drawing.Point(570, 98)
        Me.cmbCvsCod.Name = "cmbCvsCod"
        Me.cmbCvsCod.Size = New System.Drawing.Size(245, 23)
        Me.cmbCvsCod.TabIndex = 1007
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label28.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label28.ForeColor = System.Drawing.Color.Black
        Me.Label28.Location = New System.Drawing.Point(397, 99)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(157, 23)
        Me.Label28.TabIndex = 1006
        Me.Label28.Text = "使用しない支払方法"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbFBA
        '
        Me.cmbFBA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFBA.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbFBA.Items.AddRange(New Object() {"自己発送", "FBA"})
        Me.cmbFBA.Location = New System.Drawing.Point(130, 166)
        Me.cmbFBA.Name = "cmbFBA"
        Me.cmbFBA.Size = New System.Drawing.Size(90, 23)
        Me.cmbFBA.TabIndex = 13
        '
        'txtShippingPrice
        '
        Me.txtShippingPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtShippingPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShippingPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtShippingPrice.Location = New System.Drawing.Point(593, 60)
        Me.txtShippingPrice.Name = "txtShippingPrice"
        Me.txtShippingPrice.Size = New System.Drawing.Size(79, 23)
        Me.txtShippingPrice.TabIndex = 6
        Me.txtShippingPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label27.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label27.Location = New System.Drawing.Point(523, 60)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(64, 23)
        Me.Label27.TabIndex = 137
        Me.Label27.Text = "送料"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCategory
        '
        Me.txtCategory.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCategory.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCategory.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtCategory.Location = New System.Drawing.Point(303, 167)
        Me.txtCategory.Name = "txtCategory"
        Me.txtCategory.Size = New System.Drawing.Size(88, 22)
        Me.txtCategory.TabIndex = 14
        Me.txtCategory.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label26.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label26.Location = New System.Drawing.Point(226, 167)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(71, 23)
        Me.Label26.TabIndex = 136
        Me.Label26.Text = "カテゴリー"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFNSKU
        '
        Me.txtFNSKU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFNSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFNSKU.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtFNSKU.Location = New System.Drawing.Point(613, 166)
        Me.txtFNSKU.Name = "txtFNSKU"
        Me.txtFNSKU.Size = New System.Drawing.Size(95, 22)
        Me.txtFNSKU.TabIndex = 15
        Me.txtFNSKU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(8, 166)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(120, 23)
        Me.Label20.TabIndex = 131
        Me.Label20.Text = "FBA/自己発送"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label25.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label25.ForeColor = System.Drawing.Color.Black
        Me.Label25.Location = New System.Drawing.Point(549, 167)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(59, 23)
        Me.Label25.TabIndex = 130
        Me.Label25.Text = "FNSKU"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtLowPrice
        '
        Me.txtLowPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLowPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLowPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtLowPrice.Location = New System.Drawing.Point(96, 98)
        Me.txtLowPrice.Name = "txtLowPrice"
        Me.txtLowPrice.Size = New System.Drawing.Size(99, 23)
        Me.txtLowPrice.TabIndex = 8
        Me.txtLowPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label22.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(8, 98)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(80, 23)
        Me.Label22.TabIndex = 127
        Me.Label22.Text = "下限価格"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtHighPrice
        '
        Me.txtHighPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHighPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHighPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHighPrice.Location = New System.Drawing.Point(286, 98)
        Me.txtHighPrice.Name = "txtHighPrice"
        Me.txtHighPrice.Size = New System.Drawing.Size(99, 23)
        Me.txtHighPrice.TabIndex = 7
        Me.txtHighPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtQuantity
        '
        Me.txtQuantity.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQuantity.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtQuantity.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtQuantity.Location = New System.Drawing.Point(96, 60)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(40, 23)
        Me.txtQuantity.TabIndex = 3
        Me.txtQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label23.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.Location = New System.Drawing.Point(199, 98)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(80, 23)
        Me.Label23.TabIndex = 124
        Me.Label23.Text = "上限価格"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label24.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label24.Location = New System.Drawing.Point(8, 60)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(80, 23)
        Me.Label24.TabIndex = 1004
        Me.Label24.Text = "出品数"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtExhibitID
        '
        Me.txtExhibitID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExhibitID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExhibitID.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtExhibitID.Location = New System.Drawing.Point(214, 61)
        Me.txtExhibitID.Name = "txtExhibitID"
        Me.txtExhibitID.Size = New System.Drawing.Size(118, 22)
        Me.txtExhibitID.TabIndex = 4
        Me.txtExhibitID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label19.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(140, 61)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(68, 23)
        Me.Label19.TabIndex = 1005
        Me.Label19.Text = "出品ＩＤ"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtPriceUpdate
        '
        Me.txtPriceUpdate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPriceUpdate.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPriceUpdate.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPriceUpdate.Location = New System.Drawing.Point(870, 298)
        Me.txtPriceUpdate.Name = "txtPriceUpdate"
        Me.txtPriceUpdate.Size = New System.Drawing.Size(120, 23)
        Me.txtPriceUpdate.TabIndex = 23
        Me.txtPriceUpdate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(766, 298)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(96, 23)
        Me.Label15.TabIndex = 106
        Me.Label15.Text = "価格値上日"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtResultTitle
        '
        Me.txtResultTitle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResultTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResultTitle.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtResultTitle.Location = New System.Drawing.Point(136, 201)
        Me.txtResultTitle.Name = "txtResultTitle"
        Me.txtResultTitle.Size = New System.Drawing.Size(854, 22)
        Me.txtResultTitle.TabIndex = 16
        '
        'txtResultSKU
        '
        Me.txtResultSKU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResultSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResultSKU.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtResultSKU.Location = New System.Drawing.Point(280, 26)
        Me.txtResultSKU.Name = "txtResultSKU"
        Me.txtResultSKU.Size = New System.Drawing.Size(136, 22)
        Me.txtResultSKU.TabIndex = 1
        Me.txtResultSKU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtResultID
        '
        Me.txtResultID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResultID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResultID.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtResultID.Location = New System.Drawing.Point(96, 26)
        Me.txtResultID.Name = "txtResultID"
        Me.txtResultID.Size = New System.Drawing.Size(92, 22)
        Me.txtResultID.TabIndex = 0
        Me.txtResultID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtResultISBN
        '
        Me.txtResultISBN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResultISBN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResultISBN.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtResultISBN.Location = New System.Drawing.Point(523, 26)
        Me.txtResultISBN.Name = "txtResultISBN"
        Me.txtResultISBN.Size = New System.Drawing.Size(149, 22)
        Me.txtResultISBN.TabIndex = 2
        Me.txtResultISBN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCurrengRanking
        '
        Me.txtCurrengRanking.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCurrengRanking.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCurrengRanking.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtCurrengRanking.Location = New System.Drawing.Point(379, 329)
        Me.txtCurrengRanking.Name = "txtCurrengRanking"
        Me.txtCurrengRanking.Size = New System.Drawing.Size(128, 23)
        Me.txtCurrengRanking.TabIndex = 22
        Me.txtCurrengRanking.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtExhibitRanking
        '
        Me.txtExhibitRanking.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExhibitRanking.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExhibitRanking.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtExhibitRanking.Location = New System.Drawing.Point(136, 329)
        Me.txtExhibitRanking.Name = "txtExhibitRanking"
        Me.txtExhibitRanking.Size = New System.Drawing.Size(120, 23)
        Me.txtExhibitRanking.TabIndex = 21
        Me.txtExhibitRanking.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtExhibitDay
        '
        Me.txtExhibitDay.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExhibitDay.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExhibitDay.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtExhibitDay.Location = New System.Drawing.Point(593, 296)
        Me.txtExhibitDay.Name = "txtExhibitDay"
        Me.txtExhibitDay.Size = New System.Drawing.Size(163, 23)
        Me.txtExhibitDay.TabIndex = 20
        Me.txtExhibitDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(513, 296)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 23)
        Me.Label3.TabIndex = 98
        Me.Label3.Text = "出品日"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtBuyPrice
        '
        Me.txtBuyPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBuyPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBuyPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtBuyPrice.Location = New System.Drawing.Point(136, 296)
        Me.txtBuyPrice.Name = "txtBuyPrice"
        Me.txtBuyPrice.Size = New System.Drawing.Size(120, 23)
        Me.txtBuyPrice.TabIndex = 18
        Me.txtBuyPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtExhibitPrice
        '
        Me.txtExhibitPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExhibitPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExhibitPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtExhibitPrice.Location = New System.Drawing.Point(379, 296)
        Me.txtExhibitPrice.Name = "txtExhibitPrice"
        Me.txtExhibitPrice.Size = New System.Drawing.Size(128, 23)
        Me.txtExhibitPrice.TabIndex = 19
        Me.txtExhibitPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIDType
        '
        Me.txtIDType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIDType.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtIDType.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtIDType.Location = New System.Drawing.Point(144, 133)
        Me.txtIDType.Name = "txtIDType"
        Me.txtIDType.Size = New System.Drawing.Size(44, 22)
        Me.txtIDType.TabIndex = 10
        Me.txtIDType.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 133)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(128, 23)
        Me.Label10.TabIndex = 94
        Me.Label10.Text = "Product-id-type"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(262, 296)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 23)
        Me.Label6.TabIndex = 90
        Me.Label6.Text = "出品時価格"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(262, 329)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 23)
        Me.Label4.TabIndex = 88
        Me.Label4.Text = "現在ランキング"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 329)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 23)
        Me.Label2.TabIndex = 86
        Me.Label2.Text = "出品時ランキング"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGoodsID
        '
        Me.lblGoodsID.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblGoodsID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblGoodsID.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.lblGoodsID.ForeColor = System.Drawing.Color.Black
        Me.lblGoodsID.Location = New System.Drawing.Point(8, 26)
        Me.lblGoodsID.Name = "lblGoodsID"
        Me.lblGoodsID.Size = New System.Drawing.Size(80, 23)
        Me.lblGoodsID.TabIndex = 1001
        Me.lblGoodsID.Text = "商品ＩＤ"
        Me.lblGoodsID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBuyPrice
        '
        Me.lblBuyPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblBuyPrice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBuyPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBuyPrice.Location = New System.Drawing.Point(8, 297)
        Me.lblBuyPrice.Name = "lblBuyPrice"
        Me.lblBuyPrice.Size = New System.Drawing.Size(120, 23)
        Me.lblBuyPrice.TabIndex = 81
        Me.lblBuyPrice.Text = "仕入金額"
        Me.lblBuyPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbCondition
        '
        Me.cmbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCondition.Items.AddRange(New Object() {"1 ユーズド商品 - ほぼ新品 ", "2 ユーズド商品 - 非常に良い ", "3 ユーズド商品 - 良い ", "4 ユーズド商品 - 可 ", "5 コレクター商品 - ほぼ新品 ", "6 コレクター商品 - 非常に良い ", "7 コレクター商品 - 良い ", "8 コレクター商品 - 可 ", "10 再生品", "11 新品 "})
        Me.cmbCondition.Location = New System.Drawing.Point(788, 27)
        Me.cmbCondition.MaxDropDownItems = 15
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(202, 23)
        Me.cmbCondition.TabIndex = 9
        '
        'txtPrice
        '
        Me.txtPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPrice.Location = New System.Drawing.Point(280, 134)
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(99, 22)
        Me.txtPrice.TabIndex = 11
        Me.txtPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPrice
        '
        Me.lblPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblPrice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrice.Location = New System.Drawing.Point(192, 133)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(80, 23)
        Me.lblPrice.TabIndex = 79
        Me.lblPrice.Text = "現在価格"
        Me.lblPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbOverSeaDeliv
        '
        Me.cmbOverSeaDeliv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOverSeaDeliv.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbOverSeaDeliv.Items.AddRange(New Object() {"１１　国内発送のみ配送可", "１２　アジア全域に配送可", "１３　アジア、北米、ヨーロッパ全域に配送可", "１４　海外全域に配送可"})
        Me.cmbOverSeaDeliv.Location = New System.Drawing.Point(788, 62)
        Me.cmbOverSeaDeliv.Name = "cmbOverSeaDeliv"
        Me.cmbOverSeaDeliv.Size = New System.Drawing.Size(202, 23)
        Me.cmbOverSeaDeliv.TabIndex = 12
        '
        'cmbResultChgPrice
        '
        Me.cmbResultChgPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbResultChgPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbResultChgPrice.Items.AddRange(New Object() {"１．する", "２．しない"})
        Me.cmbResultChgPrice.Location = New System.Drawing.Point(437, 60)
        Me.cmbResultChgPrice.Name = "cmbResultChgPrice"
        Me.cmbResultChgPrice.Size = New System.Drawing.Size(80, 23)
        Me.cmbResultChgPrice.TabIndex = 5
        '
        'txtResultComment
        '
        Me.txtResultComment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResultComment.Location = New System.Drawing.Point(136, 233)
        Me.txtResultComment.Multiline = True
        Me.txtResultComment.Name = "txtResultComment"
        Me.txtResultComment.Size = New System.Drawing.Size(854, 56)
        Me.txtResultComment.TabIndex = 17
        '
        'lblResultComment
        '
        Me.lblResultComment.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblResultComment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResultComment.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.lblResultComment.ForeColor = System.Drawing.Color.Black
        Me.lblResultComment.Location = New System.Drawing.Point(8, 233)
        Me.lblResultComment.Name = "lblResultComment"
        Me.lblResultComment.Size = New System.Drawing.Size(120, 23)
        Me.lblResultComment.TabIndex = 14
        Me.lblResultComment.Text = "コメント"
        Me.lblResultComment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblResultCondition
        '
        Me.lblResultCondition.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblResultCondition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResultCondition.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.lblResultCondition.ForeColor = System.Drawing.Color.Black
        Me.lblResultCondition.Location = New System.Drawing.Point(690, 26)
        Me.lblResultCondition.Name = "lblResultCondition"
        Me.lblResultCondition.Size = New System.Drawing.Size(92, 23)
        Me.lblResultCondition.TabIndex = 12
        Me.lblResultCondition.Text = "コンディション"
        Me.lblResultCondition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblResultSKU
        '
        Me.lblResultSKU.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblResultSKU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResultSKU.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.lblResultSKU.ForeColor = System.Drawing.Color.Black
        Me.lblResultSKU.Location = New System.Drawing.Point(192, 26)
        Me.lblResultSKU.Name = "lblResultSKU"
        Me.lblResultSKU.Size = New System.Drawing.Size(80, 23)
        Me.lblResultSKU.TabIndex = 1002
        Me.lblResultSKU.Text = "ＳＫＵ"
        Me.lblResultSKU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblResultISBN
        '
        Me.lblResultISBN.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblResultISBN.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResultISBN.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.lblResultISBN.ForeColor = System.Drawing.Color.Black
        Me.lblResultISBN.Location = New System.Drawing.Point(424, 26)
        Me.lblResultISBN.Name = "lblResultISBN"
        Me.lblResultISBN.Size = New System.Drawing.Size(93, 23)
        Me.lblResultISBN.TabIndex = 1003
        Me.lblResultISBN.Text = "ISBN(ASIN)"
        Me.lblResultISBN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblResultSelPrice
        '
        Me.lblResultSelPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblResultSelPrice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResultSelPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.lblResultSelPrice.ForeColor = System.Drawing.Color.Black
        Me.lblResultSelPrice.Location = New System.Drawing.Point(8, 201)
        Me.lblResultSelPrice.Name = "lblResultSelPrice"
        Me.lblResultSelPrice.Size = New System.Drawing.Size(120, 23)
        Me.lblResultSelPrice.TabIndex = 12
        Me.lblResultSelPrice.Text = "タイトル"
        Me.lblResultSelPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblResultChgPrice
        '
        Me.lblResultChgPrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblResultChgPrice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResultChgPrice.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.lblResultChgPrice.ForeColor = System.Drawing.Color.Black
        Me.lblResultChgPrice.Location = New System.Drawing.Point(338, 61)
        Me.lblResultChgPrice.Name = "lblResultChgPrice"
        Me.lblResultChgPrice.Size = New System.Drawing.Size(93, 23)
        Me.lblResultChgPrice.TabIndex = 8
        Me.lblResultChgPrice.Text = "価格最適化"
        Me.lblResultChgPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(690, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 23)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "海外発送"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAmazon
        '
        Me.btnAmazon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAmazon.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAmazon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAmazon.ForeColor = System.Drawing.Color.Black
        Me.btnAmazon.Location = New System.Drawing.Point(17, 518)
        Me.btnAmazon.Name = "btnAmazon"
        Me.btnAmazon.Size = New System.Drawing.Size(110, 30)
        Me.btnAmazon.TabIndex = 3
        Me.btnAmazon.Text = "Amazon検索"
        Me.btnAmazon.UseVisualStyleBackColor = False
        '
        'btnModify
        '
        Me.btnModify.BackColor = System.Drawing.Color.Gainsboro
        Me.btnModify.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnModify.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnModify.ForeColor = System.Drawing.Color.Black
        Me.btnModify.Location = New System.Drawing.Point(23, 16)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(112, 24)
        Me.btnModify.TabIndex = 36
        Me.btnModify.Text = "商品情報修正"
        Me.btnModify.UseVisualStyleBackColor = False
        '
        'txtPriceHistory
        '
        Me.txtPriceHistory.Location = New System.Drawing.Point(130, 1)
        Me.txtPriceHistory.Multiline = True
        Me.txtPriceHistory.Name = "txtPriceHistory"
        Me.txtPriceHistory.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPriceHistory.Size = New System.Drawing.Size(100, 20)
        Me.txtPriceHistory.TabIndex = 141
        Me.txtPriceHistory.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtPurchaseDay)
        Me.GroupBox2.Controls.Add(Me.txtSalesPrice)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(694, 45)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(312, 80)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "販売情報"
        '
        'txtPurchaseDay
        '
        Me.txtPurchaseDay.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPurchaseDay.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPurchaseDay.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPurchaseDay.Location = New System.Drawing.Point(112, 16)
        Me.txtPurchaseDay.Name = "txtPurchaseDay"
        Me.txtPurchaseDay.Size = New System.Drawing.Size(192, 22)
        Me.txtPurchaseDay.TabIndex = 119
        Me.txtPurchaseDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSalesPrice
        '
        Me.txtSalesPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSalesPrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSalesPrice.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSalesPrice.Location = New System.Drawing.Point(112, 48)
        Me.txtSalesPrice.Name = "txtSalesPrice"
        Me.txtSalesPrice.Size = New System.Drawing.Size(192, 22)
        Me.txtSalesPrice.TabIndex = 117
        Me.txtSalesPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(4, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 23)
        Me.Label16.TabIndex = 116
        Me.Label16.Text = "販売価格"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(4, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 23)
        Me.Label17.TabIndex = 115
        Me.Label17.Text = "販売日"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnModify)
        Me.GroupBox3.Controls.Add(Me.btnExhibit)
        Me.GroupBox3.Location = New System.Drawing.Point(371, 502)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(348, 48)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'btnCansel
        '
        Me.btnCansel.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCansel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCansel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCansel.ForeColor = System.Drawing.Color.Black
        Me.btnCansel.Location = New System.Drawing.Point(255, 518)
        Me.btnCansel.Name = "btnCansel"
        Me.btnCansel.Size = New System.Drawing.Size(80, 24)
        Me.btnCansel.TabIndex = 5
        Me.btnCansel.Text = "キャンセル"
        Me.btnCansel.UseVisualStyleBackColor = False
        '
        'btnPriceHistory
        '
        Me.btnPriceHistory.Enabled = False
        Me.btnPriceHistory.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPriceHistory.Location = New System.Drawing.Point(698, 5)
        Me.btnPriceHistory.Name = "btnPriceHistory"
        Me.btnPriceHistory.Size = New System.Drawing.Size(125, 35)
        Me.btnPriceHistory.TabIndex = 11
        Me.btnPriceHistory.Text = "金額履歴表示"
        Me.btnPriceHistory.UseVisualStyleBackColor = True
        '
        'btnProcRecHistory
        '
        Me.btnProcRecHistory.Enabled = False
        Me.btnProcRecHistory.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnProcRecHistory.Location = New System.Drawing.Point(835, 4)
        Me.btnProcRecHistory.Name = "btnProcRecHistory"
        Me.btnProcRecHistory.Size = New System.Drawing.Size(171, 41)
        Me.btnProcRecHistory.TabIndex = 142
        Me.btnProcRecHistory.Text = "価格制限超え商品" & vbCrLf & "「価格最適化処理内容確認」" & vbCrLf & "履歴表示"
        Me.btnProcRecHistory.UseVisualStyleBackColor = True
        '
        'frmKensaku
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(1014, 555)
        Me.Controls.Add(Me.btnProcRecHistory)
        Me.Controls.Add(Me.txtPriceHistory)
        Me.Controls.Add(Me.btnPriceHistory)
        Me.Controls.Add(Me.btnCansel)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnAmazon)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.grbSearch)
        Me.Controls.Add(Me.grbResult)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKensaku"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "商品検索"
        Me.grbSearch.ResumeLayout(False)
        Me.grbSearch.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.grbResult.ResumeLayout(False)
        Me.grbResult.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grbSearch As System.Windows.Forms.GroupBox
    Friend WithEvents txtSKU As System.Windows.Forms.TextBox
    Friend WithEvents txtISBN As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnExhibit As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents rdoISBN As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSKU As System.Windows.Forms.RadioButton
    Friend WithEvents rdoID As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTitle As System.Windows.Forms.RadioButton
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents lstResult As System.Windows.Forms.ListBox
    Friend WithEvents grbResult As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblGoodsID As System.Windows.Forms.Label
    Friend WithEvents lblBuyPrice As System.Windows.Forms.Label
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblPrice As System.Windows.Forms.Label
    Friend WithEvents cmbOverSeaDeliv As System.Windows.Forms.ComboBox
    Friend WithEvents cmbResultChgPrice As System.Windows.Forms.ComboBox
    Friend WithEvents txtResultComment As System.Windows.Forms.TextBox
    Friend WithEvents lblResultComment As System.Windows.Forms.Label
    Friend WithEvents lblResultCondition As System.Windows.Forms.Label
    Friend WithEvents lblResultSKU As System.Windows.Forms.Label
    Friend WithEvents lblResultISBN As System.Windows.Forms.Label
    Friend WithEvents lblResultSelPrice As System.Windows.Forms.Label
    Friend WithEvents lblResultChgPrice As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtIDType As System.Windows.Forms.TextBox
    Friend WithEvents txtExhibitPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtBuyPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtExhibitDay As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtExhibitRanking As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrengRanking As System.Windows.Forms.TextBox
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents txtResultISBN As System.Windows.Forms.TextBox
    Friend WithEvents txtResultID As System.Windows.Forms.TextBox
    Friend WithEvents txtResultSKU As System.Windows.Forms.TextBox
    Friend WithEvents txtResultTitle As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtPriceUpdate As System.Windows.Forms.TextBox
    Friend WithEvents txtPurchaseDay As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtSalesPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtExhibitID As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnAmazon As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCansel As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoSyuppinsyuryo As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSyuppintyu As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAll As System.Windows.Forms.RadioButton
    Friend WithEvents txtLowPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtHighPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtFNSKU As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtCategory As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtShippingPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents cmbFBA As System.Windows.Forms.ComboBox
    Friend WithEvents rdoJAN As System.Windows.Forms.RadioButton
    Friend WithEvents txtJAN As System.Windows.Forms.TextBox
    Friend WithEvents btnPriceHistory As System.Windows.Forms.Button
    Friend WithEvents txtPriceHistory As System.Windows.Forms.TextBox
    Friend WithEvents cmbCvsCod As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents btnProcRecHistory As Button
    Friend WithEvents cmbShipGroup As ComboBox
    Friend WithEvents Label30 As Label
End Class
End Namespace
