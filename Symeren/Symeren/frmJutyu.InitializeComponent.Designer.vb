Namespace Symeren
Partial Class frmJutyu
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJutyu))
        Me.tbcSelles = New System.Windows.Forms.TabControl()
        Me.tbpOrderMail = New System.Windows.Forms.TabPage()
        Me.btnNoNeedTrackingNo = New System.Windows.Forms.Button()
        Me.btnNeedsTrackingNo = New System.Windows.Forms.Button()
        Me.btnReserveAnOrder = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnPayBack = New System.Windows.Forms.Button()
        Me.txtMailBody = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TextCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnGetAllMail = New System.Windows.Forms.Button()
        Me.btnReOrderSheet = New System.Windows.Forms.Button()
        Me.btnReLabel = New System.Windows.Forms.Button()
        Me.lstOrder = New System.Windows.Forms.ListBox()
        Me.btnMailDelete = New System.Windows.Forms.Button()
        Me.tbpOrderSheet = New System.Windows.Forms.TabPage()
        Me.btnPickingCSV = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkTestPrint = New System.Windows.Forms.CheckBox()
        Me.btnPickingList = New System.Windows.Forms.Button()
        Me.lstOrderSheet = New System.Windows.Forms.ListBox()
        Me.grbOrderSheetInfo = New System.Windows.Forms.GroupBox()
        Me.txtOrderSheet = New System.Windows.Forms.RichTextBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnNoPrint = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnBatchPrint = New System.Windows.Forms.Button()
        Me.tbpAddressLetter = New System.Windows.Forms.TabPage()
        Me.btnClickPost = New System.Windows.Forms.Button()
        Me.btnB2 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdbFirst = New System.Windows.Forms.RadioButton()
        Me.rdbLast = New System.Windows.Forms.RadioButton()
        Me.LabelSheet8 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1010 = New System.Windows.Forms.RadioButton()
        Me.RadioButton108 = New System.Windows.Forms.RadioButton()
        Me.RadioButton106 = New System.Windows.Forms.RadioButton()
        Me.RadioButton104 = New System.Windows.Forms.RadioButton()
        Me.RadioButton102 = New System.Windows.Forms.RadioButton()
        Me.RadioButton109 = New System.Windows.Forms.RadioButton()
        Me.RadioButton107 = New System.Windows.Forms.RadioButton()
        Me.RadioButton105 = New System.Windows.Forms.RadioButton()
        Me.RadioButton103 = New System.Windows.Forms.RadioButton()
        Me.RadioButton101 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1212 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1210 = New System.Windows.Forms.RadioButton()
        Me.RadioButton128 = New System.Windows.Forms.RadioButton()
        Me.RadioButton126 = New System.Windows.Forms.RadioButton()
        Me.RadioButton124 = New System.Windows.Forms.RadioButton()
        Me.RadioButton122 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1211 = New System.Windows.Forms.RadioButton()
        Me.RadioButton129 = New System.Windows.Forms.RadioButton()
        Me.RadioButton127 = New System.Windows.Forms.RadioButton()
        Me.RadioButton125 = New System.Windows.Forms.RadioButton()
        Me.RadioButton123 = New System.Windows.Forms.RadioButton()
        Me.RadioButton121 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel82 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel81 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel83 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel84 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel85 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel86 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel87 = New System.Windows.Forms.RadioButton()
        Me.rdbRabel88 = New System.Windows.Forms.RadioButton()
        Me.btnAddressLetterPrint = New System.Windows.Forms.Button()
        Me.tbpOrderConfirm = New System.Windows.Forms.TabPage()
        Me.txtOrderMailTitle = New System.Windows.Forms.TextBox()
        Me.txtOrderConfirmMailBody = New System.Windows.Forms.RichTextBox()
        Me.lstConfirm = New System.Windows.Forms.ListBox()
        Me.btnNotDelivery = New System.Windows.Forms.Button()
        Me.btnOrderConfPrev = New System.Windows.Forms.Button()
        Me.btnOrderConfNext = New System.Windows.Forms.Button()
        Me.btnOrderConfDelete = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnBatchSend = New System.Windows.Forms.Button()
        Me.tbpDeliveryAttention = New System.Windows.Forms.TabPage()
        Me.txtShippingMailTitle = New System.Windows.Forms.TextBox()
        Me.btnBodyUpdate = New System.Windows.Forms.Button()
        Me.txtShipmentBody = New System.Windows.Forms.RichTextBox()
        Me.lstShippingMail = New System.Windows.Forms.ListBox()
        Me.btnReserve = New System.Windows.Forms.Button()
        Me.cmbShippmentCompany = New System.Windows.Forms.ComboBox()
        Me.txtShipmentNo = New System.Windows.Forms.TextBox()
        Me.lblShipmentNo = New System.Windows.Forms.Label()
        Me.btnDeliveryAttentionPrev = New System.Windows.Forms.Button()
        Me.btnDeliveryAttentionNext = New System.Windows.Forms.Button()
        Me.btnShippingMailNoAction = New System.Windows.Forms.Button()
        Me.btnShippingMailSend = New System.Windows.Forms.Button()
        Me.btnDeliveryAttentionBatchSend = New System.Windows.Forms.Button()
        Me.btnShipmentPrint = New System.Windows.Forms.Button()
        Me.tbpSyukkaTuti = New System.Windows.Forms.TabPage()
        Me.btnBacktoShippingMailSend = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.pnlItem = New System.Windows.Forms.Panel()
        Me.lblExpedited = New System.Windows.Forms.Label()
        Me.lblSchedule = New System.Windows.Forms.Label()
        Me.lblProm = New System.Windows.Forms.Label()
        Me.lblCOD = New System.Windows.Forms.Label()
        Me.dtpShipDate = New System.Windows.Forms.DateTimePicker()
        Me.btnReserveSyukaTuti = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnPrevItem = New System.Windows.Forms.Button()
        Me.btnNextItem = New System.Windows.Forms.Button()
        Me.txtCarrierCode = New System.Windows.Forms.TextBox()
        Me.txtCarrierName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtOrderId = New System.Windows.Forms.TextBox()
        Me.txtTrackingNumber = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtShipMethod = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtOrderItemId = New System.Windows.Forms.TextBox()
        Me.btnKobetuUpLoad = New System.Windows.Forms.Button()
        Me.btnUpLoad = New System.Windows.Forms.Button()
        Me.lstSyukaTuti = New System.Windows.Forms.ListBox()
        Me.tbpReserveAnOrder = New System.Windows.Forms.TabPage()
        Me.btnSelectAllSuspended = New System.Windows.Forms.Button()
        Me.lstReserveAnOrder = New System.Windows.Forms.ListBox()
        Me.btnReleaseAnOrder = New System.Windows.Forms.Button()
        Me.grbSellesInfo = New System.Windows.Forms.GroupBox()
        Me.LabelInfo = New System.Windows.Forms.Label()
        Me.txtSuspended = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtSyukaTuti = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdoSKU = New System.Windows.Forms.RadioButton()
        Me.rdoDate = New System.Windows.Forms.RadioButton()
        Me.txtDeliveryAttention = New System.Windows.Forms.TextBox()
        Me.txtAddressLetter = New System.Windows.Forms.TextBox()
        Me.txtOrderConfirm = New System.Windows.Forms.TextBox()
        Me.txtOrderSheetPrint = New System.Windows.Forms.TextBox()
        Me.txtRecMail = New System.Windows.Forms.TextBox()
        Me.lblKen05 = New System.Windows.Forms.Label()
        Me.lblKen04 = New System.Windows.Forms.Label()
        Me.lblKen03 = New System.Windows.Forms.Label()
        Me.lblKen02 = New System.Windows.Forms.Label()
        Me.lblKen01 = New System.Windows.Forms.Label()
        Me.lblDeliveryAttention = New System.Windows.Forms.Label()
        Me.lblAddressLetter = New System.Windows.Forms.Label()
        Me.lblOrderConfirm = New System.Windows.Forms.Label()
        Me.lblOrderSheetPrint = New System.Windows.Forms.Label()
        Me.lblRecMail = New System.Windows.Forms.Label()
        Me.btnRecieve = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.CellReport1 = New JalvoRia.VBReport.CellReport(Me.components)
        Me.btnShippingExcel = New System.Windows.Forms.Button()
        Me.tbcSelles.SuspendLayout()
        Me.tbpOrderMail.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.tbpOrderSheet.SuspendLayout()
        Me.grbOrderSheetInfo.SuspendLayout()
        Me.tbpAddressLetter.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.LabelSheet8.SuspendLayout()
        Me.tbpOrderConfirm.SuspendLayout()
        Me.tbpDeliveryAttention.SuspendLayout()
        Me.tbpSyukkaTuti.SuspendLayout()
        Me.pnlItem.SuspendLayout()
        Me.tbpReserveAnOrder.SuspendLayout()
        Me.grbSellesInfo.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcSelles
        '
        Me.tbcSelles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcSelles.Controls.Add(Me.tbpOrderMail)
        Me.tbcSelles.Controls.Add(Me.tbpOrderSheet)
        Me.tbcSelles.Controls.Add(Me.tbpAddressLetter)
        Me.tbcSelles.Controls.Add(Me.tbpOrderConfirm)
        Me.tbcSelles.Controls.Add(Me.tbpDeliveryAttention)
        Me.tbcSelles.Controls.Add(Me.tbpSyukkaTuti)
        Me.tbcSelles.Controls.Add(Me.tbpReserveAnOrder)
        Me.tbcSelles.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbcSelles.Location = New System.Drawing.Point(8, 132)
        Me.tbcSelles.Name = "tbcSelles"
        Me.tbcSelles.SelectedIndex = 0
        Me.tbcSelles.Size = New System.Drawing.Size(732, 535)
        Me.tbcSelles.TabIndex = 5
        '
        'tbpOrderMail
        '
        Me.tbpOrderMail.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpOrderMail.Controls.Add(Me.btnNoNeedTrackingNo)
        Me.tbpOrderMail.Controls.Add(Me.btnNeedsTrackingNo)
        Me.tbpOrderMail.Controls.Add(Me.btnReserveAnOrder)
        Me.tbpOrderMail.Controls.Add(Me.btnSearch)
        Me.tbpOrderMail.Controls.Add(Me.btnPayBack)
        Me.tbpOrderMail.Controls.Add(Me.txtMailBody)
        Me.tbpOrderMail.Controls.Add(Me.btnGetAllMail)
        Me.tbpOrderMail.Controls.Add(Me.btnReOrderSheet)
        Me.tbpOrderMail.Controls.Add(Me.btnReLabel)
        Me.tbpOrderMail.Controls.Add(Me.lstOrder)
        Me.tbpOrderMail.Controls.Add(Me.btnMailDelete)
        Me.tbpOrderMail.Location = New System.Drawing.Point(4, 25)
        Me.tbpOrderMail.Name = "tbpOrderMail"
        Me.tbpOrderMail.Size = New System.Drawing.Size(724, 506)
        Me.tbpOrderMail.TabIndex = 0
        Me.tbpOrderMail.Text = "注文データ"
        '
        'btnNoNeedTrackingNo
        '
        Me.btnNoNeedTrackingNo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNoNeedTrackingNo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNoNeedTrackingNo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNoNeedTrackingNo.ForeColor = System.Drawing.Color.Black
        Me.btnNoNeedTrackingNo.Location = New System.Drawing.Point(298, 26)
        Me.btnNoNeedTrackingNo.Name = "btnNoNeedTrackingNo"
        Me.btnNoNeedTrackingNo.Size = New System.Drawing.Size(84, 24)
        Me.btnNoNeedTrackingNo.TabIndex = 9
        Me.btnNoNeedTrackingNo.Text = "追跡不要"
        Me.btnNoNeedTrackingNo.UseVisualStyleBackColor = False
        '
        'btnNeedsTrackingNo
        '
        Me.btnNeedsTrackingNo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNeedsTrackingNo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNeedsTrackingNo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNeedsTrackingNo.ForeColor = System.Drawing.Color.Black
        Me.btnNeedsTrackingNo.Location = New System.Drawing.Point(298, 3)
        Me.btnNeedsTrackingNo.Name = "btnNeedsTrackingNo"
        Me.btnNeedsTrackingNo.Size = New System.Drawing.Size(84, 24)
        Me.btnNeedsTrackingNo.TabIndex = 8
        Me.btnNeedsTrackingNo.Text = "追跡選択"
        Me.btnNeedsTrackingNo.UseVisualStyleBackColor = False
        '
        'btnReserveAnOrder
        '
        Me.btnReserveAnOrder.BackColor = System.Drawing.Color.Gainsboro
        Me.btnReserveAnOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReserveAnOrder.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReserveAnOrder.ForeColor = System.Drawing.Color.Black
        Me.btnReserveAnOrder.Location = New System.Drawing.Point(385, 21)
        Me.btnReserveAnOrder.Name = "btnReserveAnOrder"
        Me.btnReserveAnOrder.Size = New System.Drawing.Size(50, 24)
        Me.btnReserveAnOrder.TabIndex = 10
        Me.btnReserveAnOrder.Text = "保留"
        Me.btnReserveAnOrder.UseVisualStyleBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSearch.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.Black
        Me.btnSearch.Location = New System.Drawing.Point(234, 15)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(60, 30)
        Me.btnSearch.TabIndex = 7
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'btnPayBack
        '
        Me.btnPayBack.BackColor = System.Drawing.Color.Gainsboro
        Me.btnPayBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPayBack.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPayBack.ForeColor = System.Drawing.Color.Black
        Me.btnPayBack.Location = New System.Drawing.Point(596, 6)
        Me.btnPayBack.Name = "btnPayBack"
        Me.btnPayBack.Size = New System.Drawing.Size(110, 41)
        Me.btnPayBack.TabIndex = 13
        Me.btnPayBack.Text = "注文キャンセル" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（返金処理）"
        Me.btnPayBack.UseVisualStyleBackColor = False
        '
        'txtMailBody
        '
        Me.txtMailBody.AutoWordSelection = True
        Me.txtMailBody.BackColor = System.Drawing.Color.White
        Me.txtMailBody.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtMailBody.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailBody.Location = New System.Drawing.Point(15, 243)
        Me.txtMailBody.Name = "txtMailBody"
        Me.txtMailBody.ReadOnly = True
        Me.txtMailBody.Size = New System.Drawing.Size(690, 240)
        Me.txtMailBody.TabIndex = 15
        Me.txtMailBody.Text = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TextCopy, Me.TextPaste})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(116, 48)
        '
        'TextCopy
        '
        Me.TextCopy.Name = "TextCopy"
        Me.TextCopy.Size = New System.Drawing.Size(115, 22)
        Me.TextCopy.Text = "コピー"
        '
        'TextPaste
        '
        Me.TextPaste.Name = "TextPaste"
        Me.TextPaste.Size = New System.Drawing.Size(115, 22)
        Me.TextPaste.Text = "貼り付け"
        '
        'btnGetAllMail
        '
        Me.btnGetAllMail.BackColor = System.Drawing.Color.Gainsboro
        Me.btnGetAllMail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGetAllMail.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGetAllMail.ForeColor = System.Drawing.Color.Black
        Me.btnGetAllMail.Location = New System.Drawing.Point(492, 20)
        Me.btnGetAllMail.Name = "btnGetAllMail"
        Me.btnGetAllMail.Size = New System.Drawing.Size(100, 24)
        Me.btnGetAllMail.TabIndex = 12
        Me.btnGetAllMail.Text = "全注文取得"
        Me.btnGetAllMail.UseVisualStyleBackColor = False
        '
        'btnReOrderSheet
        '
        Me.btnReOrderSheet.BackColor = System.Drawing.Color.Gainsboro
        Me.btnReOrderSheet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReOrderSheet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReOrderSheet.ForeColor = System.Drawing.Color.Black
        Me.btnReOrderSheet.Location = New System.Drawing.Point(118, 15)
        Me.btnReOrderSheet.Name = "btnReOrderSheet"
        Me.btnReOrderSheet.Size = New System.Drawing.Size(110, 30)
        Me.btnReOrderSheet.TabIndex = 6
        Me.btnReOrderSheet.Text = "納品書再印刷"
        Me.btnReOrderSheet.UseVisualStyleBackColor = False
        '
        'btnReLabel
        '
        Me.btnReLabel.BackColor = System.Drawing.Color.Gainsboro
        Me.btnReLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReLabel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReLabel.ForeColor = System.Drawing.Color.Black
        Me.btnReLabel.Location = New System.Drawing.Point(14, 15)
        Me.btnReLabel.Name = "btnReLabel"
        Me.btnReLabel.Size = New System.Drawing.Size(100, 30)
        Me.btnReLabel.TabIndex = 5
        Me.btnReLabel.Text = "ラベル再印刷"
        Me.btnReLabel.UseVisualStyleBackColor = False
        '
        'lstOrder
        '
        Me.lstOrder.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lstOrder.HorizontalScrollbar = True
        Me.lstOrder.ItemHeight = 15
        Me.lstOrder.Location = New System.Drawing.Point(14, 51)
        Me.lstOrder.Name = "lstOrder"
        Me.lstOrder.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstOrder.Size = New System.Drawing.Size(691, 184)
        Me.lstOrder.TabIndex = 14
        '
        'btnMailDelete
        '
        Me.btnMailDelete.BackColor = System.Drawing.Color.Gainsboro
        Me.btnMailDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMailDelete.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMailDelete.ForeColor = System.Drawing.Color.Black
        Me.btnMailDelete.Location = New System.Drawing.Point(439, 21)
        Me.btnMailDelete.Name = "btnMailDelete"
        Me.btnMailDelete.Size = New System.Drawing.Size(50, 24)
        Me.btnMailDelete.TabIndex = 11
        Me.btnMailDelete.Text = "削除"
        Me.btnMailDelete.UseVisualStyleBackColor = False
        '
        'tbpOrderSheet
        '
        Me.tbpOrderSheet.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpOrderSheet.Controls.Add(Me.btnPickingCSV)
        Me.tbpOrderSheet.Controls.Add(Me.Label8)
        Me.tbpOrderSheet.Controls.Add(Me.chkTestPrint)
        Me.tbpOrderSheet.Controls.Add(Me.btnPickingList)
        Me.tbpOrderSheet.Controls.Add(Me.lstOrderSheet)
        Me.tbpOrderSheet.Controls.Add(Me.grbOrderSheetInfo)
        Me.tbpOrderSheet.Controls.Add(Me.btnNext)
        Me.tbpOrderSheet.Controls.Add(Me.btnPrev)
        Me.tbpOrderSheet.Controls.Add(Me.btnNoPrint)
        Me.tbpOrderSheet.Controls.Add(Me.btnPrint)
        Me.tbpOrderSheet.Controls.Add(Me.btnBatchPrint)
        Me.tbpOrderSheet.Location = New System.Drawing.Point(4, 25)
        Me.tbpOrderSheet.Name = "tbpOrderSheet"
        Me.tbpOrderSheet.Size = New System.Drawing.Size(724, 506)
        Me.tbpOrderSheet.TabIndex = 1
        Me.tbpOrderSheet.Text = "納品書"
        '
        'btnPickingCSV
        '
        Me.btnPickingCSV.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPickingCSV.BackColor = System.Drawing.Color.Gainsboro
        Me.btnPickingCSV.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPickingCSV.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPickingCSV.ForeColor = System.Drawing.Color.Black
        Me.btnPickingCSV.Location = New System.Drawing.Point(486, 8)
        Me.btnPickingCSV.Name = "btnPickingCSV"
        Me.btnPickingCSV.Size = New System.Drawing.Size(74, 30)
        Me.btnPickingCSV.TabIndex = 9
        Me.btnPickingCSV.Text = "CSV出力"
        Me.btnPickingCSV.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(416, 481)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 23)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "テスト印刷"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkTestPrint
        '
        Me.chkTestPrint.AutoSize = True
        Me.chkTestPrint.Location = New System.Drawing.Point(399, 486)
        Me.chkTestPrint.Name = "chkTestPrint"
        Me.chkTestPrint.Size = New System.Drawing.Size(15, 14)
        Me.chkTestPrint.TabIndex = 12
        Me.chkTestPrint.UseVisualStyleBackColor = True
        '
        'btnPickingList
        '
        Me.btnPickingList.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPickingList.BackColor = System.Drawing.Color.Gainsboro
        Me.btnPickingList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPickingList.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPickingList.ForeColor = System.Drawing.Color.Black
        Me.btnPickingList.Location = New System.Drawing.Point(345, 8)
        Me.btnPickingList.Name = "btnPickingList"
        Me.btnPickingList.Size = New System.Drawing.Size(133, 30)
        Me.btnPickingList.TabIndex = 8
        Me.btnPickingList.Text = "ピッキング票印刷"
        Me.btnPickingList.UseVisualStyleBackColor = False
        '
        'lstOrderSheet
        '
        Me.lstOrderSheet.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lstOrderSheet.ItemHeight = 15
        Me.lstOrderSheet.Location = New System.Drawing.Point(9, 47)
        Me.lstOrderSheet.Name = "lstOrderSheet"
        Me.lstOrderSheet.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstOrderSheet.Size = New System.Drawing.Size(696, 184)
        Me.lstOrderSheet.TabIndex = 12
        '
        'grbOrderSheetInfo
        '
        Me.grbOrderSheetInfo.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grbOrderSheetInfo.Controls.Add(Me.txtOrderSheet)
        Me.grbOrderSheetInfo.Location = New System.Drawing.Point(8, 239)
        Me.grbOrderSheetInfo.Name = "grbOrderSheetInfo"
        Me.grbOrderSheetInfo.Size = New System.Drawing.Size(697, 241)
        Me.grbOrderSheetInfo.TabIndex = 8
        Me.grbOrderSheetInfo.TabStop = False
        Me.grbOrderSheetInfo.Text = "納品書情報"
        '
        'txtOrderSheet
        '
        Me.txtOrderSheet.AutoWordSelection = True
        Me.txtOrderSheet.BackColor = System.Drawing.SystemColors.Window
        Me.txtOrderSheet.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtOrderSheet.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtOrderSheet.Location = New System.Drawing.Point(2, 21)
        Me.txtOrderSheet.Name = "txtOrderSheet"
        Me.txtOrderSheet.Size = New System.Drawing.Size(689, 214)
        Me.txtOrderSheet.TabIndex = 13
        Me.txtOrderSheet.Text = ""
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnNext.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNext.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNext.ForeColor = System.Drawing.Color.Black
        Me.btnNext.Location = New System.Drawing.Point(645, 8)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(60, 30)
        Me.btnNext.TabIndex = 11
        Me.btnNext.Text = "次"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnPrev
        '
        Me.btnPrev.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPrev.BackColor = System.Drawing.Color.Gainsboro
        Me.btnPrev.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrev.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrev.ForeColor = System.Drawing.Color.Black
        Me.btnPrev.Location = New System.Drawing.Point(579, 8)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(60, 30)
        Me.btnPrev.TabIndex = 10
        Me.btnPrev.Text = "前"
        Me.btnPrev.UseVisualStyleBackColor = False
        '
        'btnNoPrint
        '
        Me.btnNoPrint.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnNoPrint.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNoPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNoPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNoPrint.ForeColor = System.Drawing.Color.Black
        Me.btnNoPrint.Location = New System.Drawing.Point(228, 12)
        Me.btnNoPrint.Name = "btnNoPrint"
        Me.btnNoPrint.Size = New System.Drawing.Size(95, 24)
        Me.btnNoPrint.TabIndex = 7
        Me.btnNoPrint.Text = "印刷しない"
        Me.btnNoPrint.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPrint.BackColor = System.Drawing.Color.Gainsboro
        Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.Black
        Me.btnPrint.Location = New System.Drawing.Point(114, 8)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(86, 30)
        Me.btnPrint.TabIndex = 6
        Me.btnPrint.Text = "印刷"
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnBatchPrint
        '
        Me.btnBatchPrint.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnBatchPrint.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBatchPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBatchPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBatchPrint.ForeColor = System.Drawing.Color.Black
        Me.btnBatchPrint.Location = New System.Drawing.Point(13, 8)
        Me.btnBatchPrint.Name = "btnBatchPrint"
        Me.btnBatchPrint.Size = New System.Drawing.Size(86, 30)
        Me.btnBatchPrint.TabIndex = 5
        Me.btnBatchPrint.Text = "一括印刷"
        Me.btnBatchPrint.UseVisualStyleBackColor = False
        '
        'tbpAddressLetter
        '
        Me.tbpAddressLetter.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpAddressLetter.Controls.Add(Me.btnClickPost)
        Me.tbpAddressLetter.Controls.Add(Me.btnB2)
        Me.tbpAddressLetter.Controls.Add(Me.GroupBox1)
        Me.tbpAddressLetter.Controls.Add(Me.LabelSheet8)
        Me.tbpAddressLetter.Controls.Add(Me.btnAddressLetterPrint)
        Me.tbpAddressLetter.Location = New System.Drawing.Point(4, 25)
        Me.tbpAddressLetter.Name = "tbpAddressLetter"
        Me.tbpAddressLetter.Size = New System.Drawing.Size(724, 506)
        Me.tbpAddressLetter.TabIndex = 3
        Me.tbpAddressLetter.Text = "宛名ラベル"
        '
        'btnClickPost
        '
        Me.btnClickPost.BackColor = System.Drawing.Color.Gainsboro
        Me.btnClickPost.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClickPost.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClickPost.ForeColor = System.Drawing.Color.Black
        Me.btnClickPost.Location = New System.Drawing.Point(602, 57)
        Me.btnClickPost.Name = "btnClickPost"
        Me.btnClickPost.Size = New System.Drawing.Size(86, 36)
        Me.btnClickPost.TabIndex = 14
        Me.btnClickPost.Text = "クリックポスト" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CSV出力"
        Me.btnClickPost.UseVisualStyleBackColor = False
        '
        'btnB2
        '
        Me.btnB2.BackColor = System.Drawing.Color.Gainsboro
        Me.btnB2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnB2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnB2.ForeColor = System.Drawing.Color.Black
        Me.btnB2.Location = New System.Drawing.Point(602, 15)
        Me.btnB2.Name = "btnB2"
        Me.btnB2.Size = New System.Drawing.Size(86, 36)
        Me.btnB2.TabIndex = 13
        Me.btnB2.Text = "B2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CSV出力"
        Me.btnB2.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.GroupBox1.Controls.Add(Me.rdbFirst)
        Me.GroupBox1.Controls.Add(Me.rdbLast)
        Me.GroupBox1.Location = New System.Drawing.Point(133, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(433, 38)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'rdbFirst
        '
        Me.rdbFirst.Location = New System.Drawing.Point(9, 13)
        Me.rdbFirst.Name = "rdbFirst"
        Me.rdbFirst.Size = New System.Drawing.Size(196, 18)
        Me.rdbFirst.TabIndex = 11
        Me.rdbFirst.Text = "最初のページから印刷する"
        '
        'rdbLast
        '
        Me.rdbLast.Location = New System.Drawing.Point(211, 10)
        Me.rdbLast.Name = "rdbLast"
        Me.rdbLast.Size = New System.Drawing.Size(191, 26)
        Me.rdbLast.TabIndex = 12
        Me.rdbLast.Text = "最後のページから印刷する"
        '
        'LabelSheet8
        '
        Me.LabelSheet8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelSheet8.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.LabelSheet8.Controls.Add(Me.RadioButton1010)
        Me.LabelSheet8.Controls.Add(Me.RadioButton108)
        Me.LabelSheet8.Controls.Add(Me.RadioButton106)
        Me.LabelSheet8.Controls.Add(Me.RadioButton104)
        Me.LabelSheet8.Controls.Add(Me.RadioButton102)
        Me.LabelSheet8.Controls.Add(Me.RadioButton109)
        Me.LabelSheet8.Controls.Add(Me.RadioButton107)
        Me.LabelSheet8.Controls.Add(Me.RadioButton105)
        Me.LabelSheet8.Controls.Add(Me.RadioButton103)
        Me.LabelSheet8.Controls.Add(Me.RadioButton101)
        Me.LabelSheet8.Controls.Add(Me.RadioButton1212)
        Me.LabelSheet8.Controls.Add(Me.RadioButton1210)
        Me.LabelSheet8.Controls.Add(Me.RadioButton128)
        Me.LabelSheet8.Controls.Add(Me.RadioButton126)
        Me.LabelSheet8.Controls.Add(Me.RadioButton124)
        Me.LabelSheet8.Controls.Add(Me.RadioButton122)
        Me.LabelSheet8.Controls.Add(Me.RadioButton1211)
        Me.LabelSheet8.Controls.Add(Me.RadioButton129)
        Me.LabelSheet8.Controls.Add(Me.RadioButton127)
        Me.LabelSheet8.Controls.Add(Me.RadioButton125)
        Me.LabelSheet8.Controls.Add(Me.RadioButton123)
        Me.LabelSheet8.Controls.Add(Me.RadioButton121)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel82)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel81)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel83)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel84)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel85)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel86)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel87)
        Me.LabelSheet8.Controls.Add(Me.rdbRabel88)
        Me.LabelSheet8.Location = New System.Drawing.Point(16, 53)
        Me.LabelSheet8.Name = "LabelSheet8"
        Me.LabelSheet8.Size = New System.Drawing.Size(550, 441)
        Me.LabelSheet8.TabIndex = 12
        Me.LabelSheet8.TabStop = False
        Me.LabelSheet8.Text = "出力開始位置指定"
        '
        'RadioButton1010
        '
        Me.RadioButton1010.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1010.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton1010.Checked = True
        Me.RadioButton1010.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton1010.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1010.Location = New System.Drawing.Point(310, 334)
        Me.RadioButton1010.Name = "RadioButton1010"
        Me.RadioButton1010.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton1010.TabIndex = 34
        Me.RadioButton1010.TabStop = True
        Me.RadioButton1010.Text = "ラベル１０"
        Me.RadioButton1010.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton1010.UseVisualStyleBackColor = False
        '
        'RadioButton108
        '
        Me.RadioButton108.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton108.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton108.Checked = True
        Me.RadioButton108.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton108.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton108.Location = New System.Drawing.Point(310, 257)
        Me.RadioButton108.Name = "RadioButton108"
        Me.RadioButton108.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton108.TabIndex = 33
        Me.RadioButton108.TabStop = True
        Me.RadioButton108.Text = "ラベル８"
        Me.RadioButton108.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton108.UseVisualStyleBackColor = False
        '
        'RadioButton106
        '
        Me.RadioButton106.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton106.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton106.Checked = True
        Me.RadioButton106.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton106.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton106.Location = New System.Drawing.Point(310, 182)
        Me.RadioButton106.Name = "RadioButton106"
        Me.RadioButton106.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton106.TabIndex = 32
        Me.RadioButton106.TabStop = True
        Me.RadioButton106.Text = "ラベル６"
        Me.RadioButton106.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton106.UseVisualStyleBackColor = False
        '
        'RadioButton104
        '
        Me.RadioButton104.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton104.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton104.Checked = True
        Me.RadioButton104.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton104.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton104.Location = New System.Drawing.Point(310, 110)
        Me.RadioButton104.Name = "RadioButton104"
        Me.RadioButton104.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton104.TabIndex = 31
        Me.RadioButton104.TabStop = True
        Me.RadioButton104.Text = "ラベル４"
        Me.RadioButton104.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton104.UseVisualStyleBackColor = False
        '
        'RadioButton102
        '
        Me.RadioButton102.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton102.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton102.Checked = True
        Me.RadioButton102.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton102.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton102.Location = New System.Drawing.Point(310, 31)
        Me.RadioButton102.Name = "RadioButton102"
        Me.RadioButton102.Size = New System.Drawing.Size(200, 63)
        Me.RadioButton102.TabIndex = 30
        Me.RadioButton102.TabStop = True
        Me.RadioButton102.Text = "ラベル２"
        Me.RadioButton102.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton102.UseVisualStyleBackColor = False
        '
        'RadioButton109
        '
        Me.RadioButton109.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton109.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton109.Checked = True
        Me.RadioButton109.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton109.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton109.Location = New System.Drawing.Point(38, 334)
        Me.RadioButton109.Name = "RadioButton109"
        Me.RadioButton109.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton109.TabIndex = 29
        Me.RadioButton109.TabStop = True
        Me.RadioButton109.Text = "ラベル９"
        Me.RadioButton109.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton109.UseVisualStyleBackColor = False
        '
        'RadioButton107
        '
        Me.RadioButton107.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton107.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton107.Checked = True
        Me.RadioButton107.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton107.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton107.Location = New System.Drawing.Point(38, 257)
        Me.RadioButton107.Name = "RadioButton107"
        Me.RadioButton107.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton107.TabIndex = 28
        Me.RadioButton107.TabStop = True
        Me.RadioButton107.Text = "ラベル７"
        Me.RadioButton107.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton107.UseVisualStyleBackColor = False
        '
        'RadioButton105
        '
        Me.RadioButton105.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton105.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton105.Checked = True
        Me.RadioButton105.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton105.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton105.Location = New System.Drawing.Point(38, 182)
        Me.RadioButton105.Name = "RadioButton105"
        Me.RadioButton105.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton105.TabIndex = 27
        Me.RadioButton105.TabStop = True
        Me.RadioButton105.Text = "ラベル５"
        Me.RadioButton105.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton105.UseVisualStyleBackColor = False
        '
        'RadioButton103
        '
        Me.RadioButton103.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton103.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton103.Checked = True
        Me.RadioButton103.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton103.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton103.Location = New System.Drawing.Point(38, 110)
        Me.RadioButton103.Name = "RadioButton103"
        Me.RadioButton103.Size = New System.Drawing.Size(200, 58)
        Me.RadioButton103.TabIndex = 26
        Me.RadioButton103.TabStop = True
        Me.RadioButton103.Text = "ラベル３"
        Me.RadioButton103.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton103.UseVisualStyleBackColor = False
        '
        'RadioButton101
        '
        Me.RadioButton101.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton101.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton101.Checked = True
        Me.RadioButton101.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton101.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton101.Location = New System.Drawing.Point(38, 31)
        Me.RadioButton101.Name = "RadioButton101"
        Me.RadioButton101.Size = New System.Drawing.Size(200, 63)
        Me.RadioButton101.TabIndex = 25
        Me.RadioButton101.TabStop = True
        Me.RadioButton101.Text = "ラベル１"
        Me.RadioButton101.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton101.UseVisualStyleBackColor = False
        '
        'RadioButton1212
        '
        Me.RadioButton1212.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1212.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton1212.Checked = True
        Me.RadioButton1212.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton1212.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1212.Location = New System.Drawing.Point(310, 356)
        Me.RadioButton1212.Name = "RadioButton1212"
        Me.RadioButton1212.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton1212.TabIndex = 24
        Me.RadioButton1212.TabStop = True
        Me.RadioButton1212.Text = "ラベル１２"
        Me.RadioButton1212.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton1212.UseVisualStyleBackColor = False
        '
        'RadioButton1210
        '
        Me.RadioButton1210.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1210.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton1210.Checked = True
        Me.RadioButton1210.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton1210.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1210.Location = New System.Drawing.Point(310, 292)
        Me.RadioButton1210.Name = "RadioButton1210"
        Me.RadioButton1210.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton1210.TabIndex = 23
        Me.RadioButton1210.TabStop = True
        Me.RadioButton1210.Text = "ラベル１０"
        Me.RadioButton1210.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton1210.UseVisualStyleBackColor = False
        '
        'RadioButton128
        '
        Me.RadioButton128.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton128.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton128.Checked = True
        Me.RadioButton128.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton128.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton128.Location = New System.Drawing.Point(310, 228)
        Me.RadioButton128.Name = "RadioButton128"
        Me.RadioButton128.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton128.TabIndex = 22
        Me.RadioButton128.TabStop = True
        Me.RadioButton128.Text = "ラベル８"
        Me.RadioButton128.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton128.UseVisualStyleBackColor = False
        '
        'RadioButton126
        '
        Me.RadioButton126.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton126.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton126.Checked = True
        Me.RadioButton126.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton126.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton126.Location = New System.Drawing.Point(310, 164)
        Me.RadioButton126.Name = "RadioButton126"
        Me.RadioButton126.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton126.TabIndex = 21
        Me.RadioButton126.TabStop = True
        Me.RadioButton126.Text = "ラベル６"
        Me.RadioButton126.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton126.UseVisualStyleBackColor = False
        '
        'RadioButton124
        '
        Me.RadioButton124.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton124.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton124.Checked = True
        Me.RadioButton124.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton124.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton124.Location = New System.Drawing.Point(310, 100)
        Me.RadioButton124.Name = "RadioButton124"
        Me.RadioButton124.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton124.TabIndex = 20
        Me.RadioButton124.TabStop = True
        Me.RadioButton124.Text = "ラベル４"
        Me.RadioButton124.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton124.UseVisualStyleBackColor = False
        '
        'RadioButton122
        '
        Me.RadioButton122.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton122.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton122.Checked = True
        Me.RadioButton122.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton122.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton122.Location = New System.Drawing.Point(310, 36)
        Me.RadioButton122.Name = "RadioButton122"
        Me.RadioButton122.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton122.TabIndex = 19
        Me.RadioButton122.TabStop = True
        Me.RadioButton122.Text = "ラベル２"
        Me.RadioButton122.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton122.UseVisualStyleBackColor = False
        '
        'RadioButton1211
        '
        Me.RadioButton1211.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1211.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton1211.Checked = True
        Me.RadioButton1211.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton1211.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1211.Location = New System.Drawing.Point(38, 356)
        Me.RadioButton1211.Name = "RadioButton1211"
        Me.RadioButton1211.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton1211.TabIndex = 18
        Me.RadioButton1211.TabStop = True
        Me.RadioButton1211.Text = "ラベル１１"
        Me.RadioButton1211.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton1211.UseVisualStyleBackColor = False
        '
        'RadioButton129
        '
        Me.RadioButton129.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton129.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton129.Checked = True
        Me.RadioButton129.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton129.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton129.Location = New System.Drawing.Point(38, 292)
        Me.RadioButton129.Name = "RadioButton129"
        Me.RadioButton129.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton129.TabIndex = 17
        Me.RadioButton129.TabStop = True
        Me.RadioButton129.Text = "ラベル９"
        Me.RadioButton129.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton129.UseVisualStyleBackColor = False
        '
        'RadioButton127
        '
        Me.RadioButton127.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton127.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton127.Checked = True
        Me.RadioButton127.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton127.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton127.Location = New System.Drawing.Point(38, 228)
        Me.RadioButton127.Name = "RadioButton127"
        Me.RadioButton127.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton127.TabIndex = 16
        Me.RadioButton127.TabStop = True
        Me.RadioButton127.Text = "ラベル７"
        Me.RadioButton127.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton127.UseVisualStyleBackColor = False
        '
        'RadioButton125
        '
        Me.RadioButton125.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton125.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton125.Checked = True
        Me.RadioButton125.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton125.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton125.Location = New System.Drawing.Point(38, 164)
        Me.RadioButton125.Name = "RadioButton125"
        Me.RadioButton125.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton125.TabIndex = 15
        Me.RadioButton125.TabStop = True
        Me.RadioButton125.Text = "ラベル５"
        Me.RadioButton125.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton125.UseVisualStyleBackColor = False
        '
        'RadioButton123
        '
        Me.RadioButton123.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton123.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton123.Checked = True
        Me.RadioButton123.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton123.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton123.Location = New System.Drawing.Point(38, 100)
        Me.RadioButton123.Name = "RadioButton123"
        Me.RadioButton123.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton123.TabIndex = 14
        Me.RadioButton123.TabStop = True
        Me.RadioButton123.Text = "ラベル３"
        Me.RadioButton123.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton123.UseVisualStyleBackColor = False
        '
        'RadioButton121
        '
        Me.RadioButton121.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton121.BackColor = System.Drawing.Color.Gainsboro
        Me.RadioButton121.Checked = True
        Me.RadioButton121.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RadioButton121.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton121.Location = New System.Drawing.Point(38, 36)
        Me.RadioButton121.Name = "RadioButton121"
        Me.RadioButton121.Size = New System.Drawing.Size(200, 48)
        Me.RadioButton121.TabIndex = 13
        Me.RadioButton121.TabStop = True
        Me.RadioButton121.Text = "ラベル１"
        Me.RadioButton121.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton121.UseVisualStyleBackColor = False
        '
        'rdbRabel82
        '
        Me.rdbRabel82.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel82.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel82.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel82.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel82.Location = New System.Drawing.Point(256, 24)
        Me.rdbRabel82.Name = "rdbRabel82"
        Me.rdbRabel82.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel82.TabIndex = 1
        Me.rdbRabel82.Text = "ラベル２"
        Me.rdbRabel82.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel82.UseVisualStyleBackColor = False
        '
        'rdbRabel81
        '
        Me.rdbRabel81.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel81.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel81.Checked = True
        Me.rdbRabel81.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel81.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel81.Location = New System.Drawing.Point(24, 24)
        Me.rdbRabel81.Name = "rdbRabel81"
        Me.rdbRabel81.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel81.TabIndex = 0
        Me.rdbRabel81.TabStop = True
        Me.rdbRabel81.Text = "ラベル１"
        Me.rdbRabel81.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel81.UseVisualStyleBackColor = False
        '
        'rdbRabel83
        '
        Me.rdbRabel83.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel83.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel83.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel83.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel83.Location = New System.Drawing.Point(24, 120)
        Me.rdbRabel83.Name = "rdbRabel83"
        Me.rdbRabel83.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel83.TabIndex = 1
        Me.rdbRabel83.Text = "ラベル３"
        Me.rdbRabel83.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel83.UseVisualStyleBackColor = False
        '
        'rdbRabel84
        '
        Me.rdbRabel84.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel84.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel84.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel84.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel84.Location = New System.Drawing.Point(256, 120)
        Me.rdbRabel84.Name = "rdbRabel84"
        Me.rdbRabel84.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel84.TabIndex = 1
        Me.rdbRabel84.Text = "ラベル４"
        Me.rdbRabel84.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel84.UseVisualStyleBackColor = False
        '
        'rdbRabel85
        '
        Me.rdbRabel85.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel85.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel85.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel85.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel85.Location = New System.Drawing.Point(20, 213)
        Me.rdbRabel85.Name = "rdbRabel85"
        Me.rdbRabel85.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel85.TabIndex = 1
        Me.rdbRabel85.Text = "ラベル５"
        Me.rdbRabel85.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel85.UseVisualStyleBackColor = False
        '
        'rdbRabel86
        '
        Me.rdbRabel86.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel86.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel86.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel86.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel86.Location = New System.Drawing.Point(256, 216)
        Me.rdbRabel86.Name = "rdbRabel86"
        Me.rdbRabel86.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel86.TabIndex = 1
        Me.rdbRabel86.Text = "ラベル６"
        Me.rdbRabel86.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel86.UseVisualStyleBackColor = False
        '
        'rdbRabel87
        '
        Me.rdbRabel87.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel87.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel87.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel87.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel87.Location = New System.Drawing.Point(24, 312)
        Me.rdbRabel87.Name = "rdbRabel87"
        Me.rdbRabel87.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel87.TabIndex = 1
        Me.rdbRabel87.Text = "ラベル７"
        Me.rdbRabel87.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel87.UseVisualStyleBackColor = False
        '
        'rdbRabel88
        '
        Me.rdbRabel88.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbRabel88.BackColor = System.Drawing.Color.Gainsboro
        Me.rdbRabel88.Cursor = System.Windows.Forms.Cursors.Hand
        Me.rdbRabel88.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbRabel88.Location = New System.Drawing.Point(256, 312)
        Me.rdbRabel88.Name = "rdbRabel88"
        Me.rdbRabel88.Size = New System.Drawing.Size(200, 80)
        Me.rdbRabel88.TabIndex = 1
        Me.rdbRabel88.Text = "ラベル８"
        Me.rdbRabel88.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdbRabel88.UseVisualStyleBackColor = False
        '
        'btnAddressLetterPrint
        '
        Me.btnAddressLetterPrint.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAddressLetterPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAddressLetterPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAddressLetterPrint.ForeColor = System.Drawing.Color.Black
        Me.btnAddressLetterPrint.Location = New System.Drawing.Point(32, 15)
        Me.btnAddressLetterPrint.Name = "btnAddressLetterPrint"
        Me.btnAddressLetterPrint.Size = New System.Drawing.Size(80, 30)
        Me.btnAddressLetterPrint.TabIndex = 9
        Me.btnAddressLetterPrint.Text = "印刷"
        Me.btnAddressLetterPrint.UseVisualStyleBackColor = False
        '
        'tbpOrderConfirm
        '
        Me.tbpOrderConfirm.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpOrderConfirm.Controls.Add(Me.txtOrderMailTitle)
        Me.tbpOrderConfirm.Controls.Add(Me.txtOrderConfirmMailBody)
        Me.tbpOrderConfirm.Controls.Add(Me.lstConfirm)
        Me.tbpOrderConfirm.Controls.Add(Me.btnNotDelivery)
        Me.tbpOrderConfirm.Controls.Add(Me.btnOrderConfPrev)
        Me.tbpOrderConfirm.Controls.Add(Me.btnOrderConfNext)
        Me.tbpOrderConfirm.Controls.Add(Me.btnOrderConfDelete)
        Me.tbpOrderConfirm.Controls.Add(Me.btnSend)
        Me.tbpOrderConfirm.Controls.Add(Me.btnBatchSend)
        Me.tbpOrderConfirm.Location = New System.Drawing.Point(4, 25)
        Me.tbpOrderConfirm.Name = "tbpOrderConfirm"
        Me.tbpOrderConfirm.Size = New System.Drawing.Size(724, 506)
        Me.tbpOrderConfirm.TabIndex = 2
        Me.tbpOrderConfirm.Text = "受注連絡"
        '
        'txtOrderMailTitle
        '
        Me.txtOrderMailTitle.BackColor = System.Drawing.SystemColors.Window
        Me.txtOrderMailTitle.Location = New System.Drawing.Point(10, 282)
        Me.txtOrderMailTitle.Name = "txtOrderMailTitle"
        Me.txtOrderMailTitle.Size = New System.Drawing.Size(695, 22)
        Me.txtOrderMailTitle.TabIndex = 15
        '
        'txtOrderConfirmMailBody
        '
        Me.txtOrderConfirmMailBody.AutoWordSelection = True
        Me.txtOrderConfirmMailBody.BackColor = System.Drawing.SystemColors.Window
        Me.txtOrderConfirmMailBody.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtOrderConfirmMailBody.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtOrderConfirmMailBody.Location = New System.Drawing.Point(9, 309)
        Me.txtOrderConfirmMailBody.Name = "txtOrderConfirmMailBody"
        Me.txtOrderConfirmMailBody.Size = New System.Drawing.Size(695, 174)
        Me.txtOrderConfirmMailBody.TabIndex = 16
        Me.txtOrderConfirmMailBody.Text = ""
        '
        'lstConfirm
        '
        Me.lstConfirm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lstConfirm.ItemHeight = 15
        Me.lstConfirm.Location = New System.Drawing.Point(9, 68)
        Me.lstConfirm.Name = "lstConfirm"
        Me.lstConfirm.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstConfirm.Size = New System.Drawing.Size(696, 199)
        Me.lstConfirm.TabIndex = 14
        '
        'btnNotDelivery
        '
        Me.btnNotDelivery.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNotDelivery.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNotDelivery.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNotDelivery.ForeColor = System.Drawing.Color.Black
        Me.btnNotDelivery.Location = New System.Drawing.Point(614, 24)
        Me.btnNotDelivery.Name = "btnNotDelivery"
        Me.btnNotDelivery.Size = New System.Drawing.Size(91, 24)
        Me.btnNotDelivery.TabIndex = 13
        Me.btnNotDelivery.Text = "送信しない"
        Me.btnNotDelivery.UseVisualStyleBackColor = False
        '
        'btnOrderConfPrev
        '
        Me.btnOrderConfPrev.BackColor = System.Drawing.Color.Gainsboro
        Me.btnOrderConfPrev.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOrderConfPrev.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOrderConfPrev.ForeColor = System.Drawing.Color.Black
        Me.btnOrderConfPrev.Location = New System.Drawing.Point(279, 24)
        Me.btnOrderConfPrev.Name = "btnOrderConfPrev"
        Me.btnOrderConfPrev.Size = New System.Drawing.Size(91, 30)
        Me.btnOrderConfPrev.TabIndex = 10
        Me.btnOrderConfPrev.Text = "前"
        Me.btnOrderConfPrev.UseVisualStyleBackColor = False
        '
        'btnOrderConfNext
        '
        Me.btnOrderConfNext.BackColor = System.Drawing.Color.Gainsboro
        Me.btnOrderConfNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOrderConfNext.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOrderConfNext.ForeColor = System.Drawing.Color.Black
        Me.btnOrderConfNext.Location = New System.Drawing.Point(375, 24)
        Me.btnOrderConfNext.Name = "btnOrderConfNext"
        Me.btnOrderConfNext.Size = New System.Drawing.Size(91, 30)
        Me.btnOrderConfNext.TabIndex = 11
        Me.btnOrderConfNext.Text = "次"
        Me.btnOrderConfNext.UseVisualStyleBackColor = False
        '
        'btnOrderConfDelete
        '
        Me.btnOrderConfDelete.BackColor = System.Drawing.Color.Gainsboro
        Me.btnOrderConfDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOrderConfDelete.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOrderConfDelete.ForeColor = System.Drawing.Color.Black
        Me.btnOrderConfDelete.Location = New System.Drawing.Point(524, 24)
        Me.btnOrderConfDelete.Name = "btnOrderConfDelete"
        Me.btnOrderConfDelete.Size = New System.Drawing.Size(68, 24)
        Me.btnOrderConfDelete.TabIndex = 12
        Me.btnOrderConfDelete.Text = "削除"
        Me.btnOrderConfDelete.UseVisualStyleBackColor = False
        '
        'btnSend
        '
        Me.btnSend.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSend.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSend.ForeColor = System.Drawing.Color.Black
        Me.btnSend.Location = New System.Drawing.Point(132, 24)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(91, 30)
        Me.btnSend.TabIndex = 9
        Me.btnSend.Text = "送信"
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'btnBatchSend
        '
        Me.btnBatchSend.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBatchSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBatchSend.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBatchSend.ForeColor = System.Drawing.Color.Black
        Me.btnBatchSend.Location = New System.Drawing.Point(10, 24)
        Me.btnBatchSend.Name = "btnBatchSend"
        Me.btnBatchSend.Size = New System.Drawing.Size(91, 30)
        Me.btnBatchSend.TabIndex = 8
        Me.btnBatchSend.Text = "一括送信"
        Me.btnBatchSend.UseVisualStyleBackColor = False
        '
        'tbpDeliveryAttention
        '
        Me.tbpDeliveryAttention.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpDeliveryAttention.Controls.Add(Me.btnShippingExcel)
        Me.tbpDeliveryAttention.Controls.Add(Me.txtShippingMailTitle)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnBodyUpdate)
        Me.tbpDeliveryAttention.Controls.Add(Me.txtShipmentBody)
        Me.tbpDeliveryAttention.Controls.Add(Me.lstShippingMail)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnReserve)
        Me.tbpDeliveryAttention.Controls.Add(Me.cmbShippmentCompany)
        Me.tbpDeliveryAttention.Controls.Add(Me.txtShipmentNo)
        Me.tbpDeliveryAttention.Controls.Add(Me.lblShipmentNo)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnDeliveryAttentionPrev)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnDeliveryAttentionNext)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnShippingMailNoAction)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnShippingMailSend)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnDeliveryAttentionBatchSend)
        Me.tbpDeliveryAttention.Controls.Add(Me.btnShipmentPrint)
        Me.tbpDeliveryAttention.Location = New System.Drawing.Point(4, 25)
        Me.tbpDeliveryAttention.Name = "tbpDeliveryAttention"
        Me.tbpDeliveryAttention.Size = New System.Drawing.Size(724, 506)
        Me.tbpDeliveryAttention.TabIndex = 4
        Me.tbpDeliveryAttention.Text = "発送連絡"
        '
        'txtShippingMailTitle
        '
        Me.txtShippingMailTitle.BackColor = System.Drawing.SystemColors.Window
        Me.txtShippingMailTitle.Location = New System.Drawing.Point(8, 250)
        Me.txtShippingMailTitle.Name = "txtShippingMailTitle"
        Me.txtShippingMailTitle.Size = New System.Drawing.Size(696, 22)
        Me.txtShippingMailTitle.TabIndex = 17
        '
        'btnBodyUpdate
        '
        Me.btnBodyUpdate.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBodyUpdate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBodyUpdate.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBodyUpdate.ForeColor = System.Drawing.Color.Black
        Me.btnBodyUpdate.Location = New System.Drawing.Point(573, 11)
        Me.btnBodyUpdate.Name = "btnBodyUpdate"
        Me.btnBodyUpdate.Size = New System.Drawing.Size(132, 39)
        Me.btnBodyUpdate.TabIndex = 13
        Me.btnBodyUpdate.Text = "メール本文修正・保存"
        Me.btnBodyUpdate.UseVisualStyleBackColor = False
        '
        'txtShipmentBody
        '
        Me.txtShipmentBody.AutoWordSelection = True
        Me.txtShipmentBody.BackColor = System.Drawing.SystemColors.Window
        Me.txtShipmentBody.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtShipmentBody.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtShipmentBody.Location = New System.Drawing.Point(8, 275)
        Me.txtShipmentBody.Name = "txtShipmentBody"
        Me.txtShipmentBody.Size = New System.Drawing.Size(696, 204)
        Me.txtShipmentBody.TabIndex = 18
        Me.txtShipmentBody.Text = ""
        '
        'lstShippingMail
        '
        Me.lstShippingMail.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lstShippingMail.ItemHeight = 15
        Me.lstShippingMail.Location = New System.Drawing.Point(8, 84)
        Me.lstShippingMail.Name = "lstShippingMail"
        Me.lstShippingMail.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstShippingMail.Size = New System.Drawing.Size(697, 154)
        Me.lstShippingMail.TabIndex = 16
        '
        'btnReserve
        '
        Me.btnReserve.BackColor = System.Drawing.Color.Gainsboro
        Me.btnReserve.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReserve.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReserve.ForeColor = System.Drawing.Color.Black
        Me.btnReserve.Location = New System.Drawing.Point(445, 11)
        Me.btnReserve.Name = "btnReserve"
        Me.btnReserve.Size = New System.Drawing.Size(112, 39)
        Me.btnReserve.TabIndex = 12
        Me.btnReserve.Text = "追跡番号・運送会社修正・保存"
        Me.btnReserve.UseVisualStyleBackColor = False
        '
        'cmbShippmentCompany
        '
        Me.cmbShippmentCompany.BackColor = System.Drawing.SystemColors.Window
        Me.cmbShippmentCompany.ItemHeight = 15
        Me.cmbShippmentCompany.Location = New System.Drawing.Point(573, 55)
        Me.cmbShippmentCompany.Name = "cmbShippmentCompany"
        Me.cmbShippmentCompany.Size = New System.Drawing.Size(132, 23)
        Me.cmbShippmentCompany.TabIndex = 15
        '
        'txtShipmentNo
        '
        Me.txtShipmentNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtShipmentNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtShipmentNo.Location = New System.Drawing.Point(436, 55)
        Me.txtShipmentNo.Name = "txtShipmentNo"
        Me.txtShipmentNo.Size = New System.Drawing.Size(132, 22)
        Me.txtShipmentNo.TabIndex = 14
        '
        'lblShipmentNo
        '
        Me.lblShipmentNo.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblShipmentNo.Location = New System.Drawing.Point(356, 54)
        Me.lblShipmentNo.Name = "lblShipmentNo"
        Me.lblShipmentNo.Size = New System.Drawing.Size(79, 23)
        Me.lblShipmentNo.TabIndex = 18
        Me.lblShipmentNo.Text = "追跡番号"
        Me.lblShipmentNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDeliveryAttentionPrev
        '
        Me.btnDeliveryAttentionPrev.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDeliveryAttentionPrev.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDeliveryAttentionPrev.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDeliveryAttentionPrev.ForeColor = System.Drawing.Color.Black
        Me.btnDeliveryAttentionPrev.Location = New System.Drawing.Point(200, 9)
        Me.btnDeliveryAttentionPrev.Name = "btnDeliveryAttentionPrev"
        Me.btnDeliveryAttentionPrev.Size = New System.Drawing.Size(50, 30)
        Me.btnDeliveryAttentionPrev.TabIndex = 7
        Me.btnDeliveryAttentionPrev.Text = "前"
        Me.btnDeliveryAttentionPrev.UseVisualStyleBackColor = False
        '
        'btnDeliveryAttentionNext
        '
        Me.btnDeliveryAttentionNext.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDeliveryAttentionNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDeliveryAttentionNext.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDeliveryAttentionNext.ForeColor = System.Drawing.Color.Black
        Me.btnDeliveryAttentionNext.Location = New System.Drawing.Point(256, 9)
        Me.btnDeliveryAttentionNext.Name = "btnDeliveryAttentionNext"
        Me.btnDeliveryAttentionNext.Size = New System.Drawing.Size(50, 30)
        Me.btnDeliveryAttentionNext.TabIndex = 8
        Me.btnDeliveryAttentionNext.Text = "次"
        Me.btnDeliveryAttentionNext.UseVisualStyleBackColor = False
        '
        'btnShippingMailNoAction
        '
        Me.btnShippingMailNoAction.BackColor = System.Drawing.Color.Gainsboro
        Me.btnShippingMailNoAction.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShippingMailNoAction.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShippingMailNoAction.ForeColor = System.Drawing.Color.Black
        Me.btnShippingMailNoAction.Location = New System.Drawing.Point(40, 50)
        Me.btnShippingMailNoAction.Name = "btnShippingMailNoAction"
        Me.btnShippingMailNoAction.Size = New System.Drawing.Size(94, 30)
        Me.btnShippingMailNoAction.TabIndex = 9
        Me.btnShippingMailNoAction.Text = "送信しない"
        Me.btnShippingMailNoAction.UseVisualStyleBackColor = False
        '
        'btnShippingMailSend
        '
        Me.btnShippingMailSend.BackColor = System.Drawing.Color.Gainsboro
        Me.btnShippingMailSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShippingMailSend.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShippingMailSend.ForeColor = System.Drawing.Color.Black
        Me.btnShippingMailSend.Location = New System.Drawing.Point(103, 11)
        Me.btnShippingMailSend.Name = "btnShippingMailSend"
        Me.btnShippingMailSend.Size = New System.Drawing.Size(60, 30)
        Me.btnShippingMailSend.TabIndex = 6
        Me.btnShippingMailSend.Text = "送信"
        Me.btnShippingMailSend.UseVisualStyleBackColor = False
        '
        'btnDeliveryAttentionBatchSend
        '
        Me.btnDeliveryAttentionBatchSend.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDeliveryAttentionBatchSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDeliveryAttentionBatchSend.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDeliveryAttentionBatchSend.ForeColor = System.Drawing.Color.Black
        Me.btnDeliveryAttentionBatchSend.Location = New System.Drawing.Point(7, 11)
        Me.btnDeliveryAttentionBatchSend.Name = "btnDeliveryAttentionBatchSend"
        Me.btnDeliveryAttentionBatchSend.Size = New System.Drawing.Size(80, 30)
        Me.btnDeliveryAttentionBatchSend.TabIndex = 5
        Me.btnDeliveryAttentionBatchSend.Text = "一括送信"
        Me.btnDeliveryAttentionBatchSend.UseVisualStyleBackColor = False
        '
        'btnShipmentPrint
        '
        Me.btnShipmentPrint.BackColor = System.Drawing.Color.Gainsboro
        Me.btnShipmentPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShipmentPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShipmentPrint.ForeColor = System.Drawing.Color.Black
        Me.btnShipmentPrint.Location = New System.Drawing.Point(169, 50)
        Me.btnShipmentPrint.Name = "btnShipmentPrint"
        Me.btnShipmentPrint.Size = New System.Drawing.Size(78, 30)
        Me.btnShipmentPrint.TabIndex = 10
        Me.btnShipmentPrint.Text = "出荷票"
        Me.btnShipmentPrint.UseVisualStyleBackColor = False
        '
        'tbpSyukkaTuti
        '
        Me.tbpSyukkaTuti.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpSyukkaTuti.Controls.Add(Me.btnBacktoShippingMailSend)
        Me.tbpSyukkaTuti.Controls.Add(Me.btnDelete)
        Me.tbpSyukkaTuti.Controls.Add(Me.pnlItem)
        Me.tbpSyukkaTuti.Controls.Add(Me.btnKobetuUpLoad)
        Me.tbpSyukkaTuti.Controls.Add(Me.btnUpLoad)
        Me.tbpSyukkaTuti.Controls.Add(Me.lstSyukaTuti)
        Me.tbpSyukkaTuti.Location = New System.Drawing.Point(4, 25)
        Me.tbpSyukkaTuti.Name = "tbpSyukkaTuti"
        Me.tbpSyukkaTuti.Size = New System.Drawing.Size(724, 506)
        Me.tbpSyukkaTuti.TabIndex = 5
        Me.tbpSyukkaTuti.Text = "出荷通知"
        '
        'btnBacktoShippingMailSend
        '
        Me.btnBacktoShippingMailSend.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBacktoShippingMailSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBacktoShippingMailSend.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.btnBacktoShippingMailSend.ForeColor = System.Drawing.Color.Black
        Me.btnBacktoShippingMailSend.Location = New System.Drawing.Point(524, 21)
        Me.btnBacktoShippingMailSend.Name = "btnBacktoShippingMailSend"
        Me.btnBacktoShippingMailSend.Size = New System.Drawing.Size(67, 24)
        Me.btnBacktoShippingMailSend.TabIndex = 7
        Me.btnBacktoShippingMailSend.Text = "戻す"
        Me.btnBacktoShippingMailSend.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelete.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.btnDelete.ForeColor = System.Drawing.Color.Black
        Me.btnDelete.Location = New System.Drawing.Point(637, 21)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(69, 24)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "削除"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'pnlItem
        '
        Me.pnlItem.Controls.Add(Me.lblExpedited)
        Me.pnlItem.Controls.Add(Me.lblSchedule)
        Me.pnlItem.Controls.Add(Me.lblProm)
        Me.pnlItem.Controls.Add(Me.lblCOD)
        Me.pnlItem.Controls.Add(Me.dtpShipDate)
        Me.pnlItem.Controls.Add(Me.btnReserveSyukaTuti)
        Me.pnlItem.Controls.Add(Me.lblTitle)
        Me.pnlItem.Controls.Add(Me.btnPrevItem)
        Me.pnlItem.Controls.Add(Me.btnNextItem)
        Me.pnlItem.Controls.Add(Me.txtCarrierCode)
        Me.pnlItem.Controls.Add(Me.txtCarrierName)
        Me.pnlItem.Controls.Add(Me.Label3)
        Me.pnlItem.Controls.Add(Me.Label4)
        Me.pnlItem.Controls.Add(Me.txtOrderId)
        Me.pnlItem.Controls.Add(Me.txtTrackingNumber)
        Me.pnlItem.Controls.Add(Me.Label10)
        Me.pnlItem.Controls.Add(Me.Label5)
        Me.pnlItem.Controls.Add(Me.txtShipMethod)
        Me.pnlItem.Controls.Add(Me.Label11)
        Me.pnlItem.Controls.Add(Me.Label6)
        Me.pnlItem.Controls.Add(Me.txtQuantity)
        Me.pnlItem.Controls.Add(Me.Label12)
        Me.pnlItem.Controls.Add(Me.Label7)
        Me.pnlItem.Controls.Add(Me.txtOrderItemId)
        Me.pnlItem.Location = New System.Drawing.Point(9, 300)
        Me.pnlItem.Name = "pnlItem"
        Me.pnlItem.Size = New System.Drawing.Size(696, 205)
        Me.pnlItem.TabIndex = 59
        '
        'lblExpedited
        '
        Me.lblExpedited.AutoSize = True
        Me.lblExpedited.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblExpedited.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblExpedited.Location = New System.Drawing.Point(39, 175)
        Me.lblExpedited.Name = "lblExpedited"
        Me.lblExpedited.Size = New System.Drawing.Size(116, 16)
        Me.lblExpedited.TabIndex = 67
        Me.lblExpedited.Text = "お急ぎ便　注文"
        Me.lblExpedited.Visible = False
        '
        'lblSchedule
        '
        Me.lblSchedule.AutoSize = True
        Me.lblSchedule.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchedule.ForeColor = System.Drawing.Color.Black
        Me.lblSchedule.Location = New System.Drawing.Point(191, 175)
        Me.lblSchedule.Name = "lblSchedule"
        Me.lblSchedule.Size = New System.Drawing.Size(173, 16)
        Me.lblSchedule.TabIndex = 66
        Me.lblSchedule.Text = "日時時間帯指定　注文"
        Me.lblSchedule.Visible = False
        '
        'lblProm
        '
        Me.lblProm.AutoSize = True
        Me.lblProm.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProm.ForeColor = System.Drawing.Color.Blue
        Me.lblProm.Location = New System.Drawing.Point(39, 151)
        Me.lblProm.Name = "lblProm"
        Me.lblProm.Size = New System.Drawing.Size(177, 16)
        Me.lblProm.TabIndex = 65
        Me.lblProm.Text = "プロモーション適用　注文"
        Me.lblProm.Visible = False
        '
        'lblCOD
        '
        Me.lblCOD.AutoSize = True
        Me.lblCOD.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCOD.ForeColor = System.Drawing.Color.Red
        Me.lblCOD.Location = New System.Drawing.Point(248, 151)
        Me.lblCOD.Name = "lblCOD"
        Me.lblCOD.Size = New System.Drawing.Size(116, 16)
        Me.lblCOD.TabIndex = 64
        Me.lblCOD.Text = "代金引換 注文"
        Me.lblCOD.Visible = False
        '
        'dtpShipDate
        '
        Me.dtpShipDate.Location = New System.Drawing.Point(118, 114)
        Me.dtpShipDate.Name = "dtpShipDate"
        Me.dtpShipDate.Size = New System.Drawing.Size(189, 22)
        Me.dtpShipDate.TabIndex = 8
        '
        'btnReserveSyukaTuti
        '
        Me.btnReserveSyukaTuti.Location = New System.Drawing.Point(424, 152)
        Me.btnReserveSyukaTuti.Name = "btnReserveSyukaTuti"
        Me.btnReserveSyukaTuti.Size = New System.Drawing.Size(60, 30)
        Me.btnReserveSyukaTuti.TabIndex = 11
        Me.btnReserveSyukaTuti.Text = "保存"
        Me.btnReserveSyukaTuti.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(13, 5)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(27, 15)
        Me.lblTitle.TabIndex = 61
        Me.lblTitle.Text = "　　"
        '
        'btnPrevItem
        '
        Me.btnPrevItem.Location = New System.Drawing.Point(532, 152)
        Me.btnPrevItem.Name = "btnPrevItem"
        Me.btnPrevItem.Size = New System.Drawing.Size(50, 30)
        Me.btnPrevItem.TabIndex = 12
        Me.btnPrevItem.Text = "前"
        Me.btnPrevItem.UseVisualStyleBackColor = True
        '
        'btnNextItem
        '
        Me.btnNextItem.Location = New System.Drawing.Point(594, 152)
        Me.btnNextItem.Name = "btnNextItem"
        Me.btnNextItem.Size = New System.Drawing.Size(50, 30)
        Me.btnNextItem.TabIndex = 13
        Me.btnNextItem.Text = "次"
        Me.btnNextItem.UseVisualStyleBackColor = True
        '
        'txtCarrierCode
        '
        Me.txtCarrierCode.Location = New System.Drawing.Point(450, 25)
        Me.txtCarrierCode.Name = "txtCarrierCode"
        Me.txtCarrierCode.ReadOnly = True
        Me.txtCarrierCode.Size = New System.Drawing.Size(220, 22)
        Me.txtCarrierCode.TabIndex = 52
        '
        'txtCarrierName
        '
        Me.txtCarrierName.Location = New System.Drawing.Point(450, 55)
        Me.txtCarrierName.Name = "txtCarrierName"
        Me.txtCarrierName.Size = New System.Drawing.Size(220, 22)
        Me.txtCarrierName.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 15)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "order-id"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(335, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 15)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "carrier-name"
        '
        'txtOrderId
        '
        Me.txtOrderId.Location = New System.Drawing.Point(118, 25)
        Me.txtOrderId.Name = "txtOrderId"
        Me.txtOrderId.ReadOnly = True
        Me.txtOrderId.Size = New System.Drawing.Size(189, 22)
        Me.txtOrderId.TabIndex = 32
        '
        'txtTrackingNumber
        '
        Me.txtTrackingNumber.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTrackingNumber.Location = New System.Drawing.Point(450, 83)
        Me.txtTrackingNumber.Name = "txtTrackingNumber"
        Me.txtTrackingNumber.Size = New System.Drawing.Size(220, 22)
        Me.txtTrackingNumber.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(13, 114)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 15)
        Me.Label10.TabIndex = 45
        Me.Label10.Text = "ship-date"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(335, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 15)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "tracking-number"
        '
        'txtShipMethod
        '
        Me.txtShipMethod.Location = New System.Drawing.Point(450, 111)
        Me.txtShipMethod.Name = "txtShipMethod"
        Me.txtShipMethod.Size = New System.Drawing.Size(220, 22)
        Me.txtShipMethod.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(13, 86)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 15)
        Me.Label11.TabIndex = 47
        Me.Label11.Text = "quantity"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(335, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 15)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "ship-method"
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(118, 83)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.ReadOnly = True
        Me.txtQuantity.Size = New System.Drawing.Size(189, 22)
        Me.txtQuantity.TabIndex = 48
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(13, 58)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(93, 15)
        Me.Label12.TabIndex = 49
        Me.Label12.Text = "order-item-id"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(335, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 15)
        Me.Label7.TabIndex = 51
        Me.Label7.Text = "carrier-code"
        '
        'txtOrderItemId
        '
        Me.txtOrderItemId.Location = New System.Drawing.Point(118, 55)
        Me.txtOrderItemId.Name = "txtOrderItemId"
        Me.txtOrderItemId.ReadOnly = True
        Me.txtOrderItemId.Size = New System.Drawing.Size(189, 22)
        Me.txtOrderItemId.TabIndex = 50
        '
        'btnKobetuUpLoad
        '
        Me.btnKobetuUpLoad.BackColor = System.Drawing.Color.Gainsboro
        Me.btnKobetuUpLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnKobetuUpLoad.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKobetuUpLoad.ForeColor = System.Drawing.Color.Black
        Me.btnKobetuUpLoad.Location = New System.Drawing.Point(153, 14)
        Me.btnKobetuUpLoad.Name = "btnKobetuUpLoad"
        Me.btnKobetuUpLoad.Size = New System.Drawing.Size(124, 39)
        Me.btnKobetuUpLoad.TabIndex = 6
        Me.btnKobetuUpLoad.Text = "個別アップロード"
        Me.btnKobetuUpLoad.UseVisualStyleBackColor = False
        '
        'btnUpLoad
        '
        Me.btnUpLoad.BackColor = System.Drawing.Color.Gainsboro
        Me.btnUpLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUpLoad.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpLoad.ForeColor = System.Drawing.Color.Black
        Me.btnUpLoad.Location = New System.Drawing.Point(9, 14)
        Me.btnUpLoad.Name = "btnUpLoad"
        Me.btnUpLoad.Size = New System.Drawing.Size(124, 39)
        Me.btnUpLoad.TabIndex = 5
        Me.btnUpLoad.Text = "一括アップロード"
        Me.btnUpLoad.UseVisualStyleBackColor = False
        '
        'lstSyukaTuti
        '
        Me.lstSyukaTuti.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lstSyukaTuti.ItemHeight = 15
        Me.lstSyukaTuti.Location = New System.Drawing.Point(8, 67)
        Me.lstSyukaTuti.Name = "lstSyukaTuti"
        Me.lstSyukaTuti.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSyukaTuti.Size = New System.Drawing.Size(697, 214)
        Me.lstSyukaTuti.TabIndex = 9
        '
        'tbpReserveAnOrder
        '
        Me.tbpReserveAnOrder.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpReserveAnOrder.Controls.Add(Me.btnSelectAllSuspended)
        Me.tbpReserveAnOrder.Controls.Add(Me.lstReserveAnOrder)
        Me.tbpReserveAnOrder.Controls.Add(Me.btnReleaseAnOrder)
        Me.tbpReserveAnOrder.Location = New System.Drawing.Point(4, 25)
        Me.tbpReserveAnOrder.Name = "tbpReserveAnOrder"
        Me.tbpReserveAnOrder.Size = New System.Drawing.Size(724, 506)
        Me.tbpReserveAnOrder.TabIndex = 6
        Me.tbpReserveAnOrder.Text = "保留"
        '
        'btnSelectAllSuspended
        '
        Me.btnSelectAllSuspended.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAllSuspended.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSelectAllSuspended.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSelectAllSuspended.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSelectAllSuspended.ForeColor = System.Drawing.Color.Black
        Me.btnSelectAllSuspended.Location = New System.Drawing.Point(418, 16)
        Me.btnSelectAllSuspended.Name = "btnSelectAllSuspended"
        Me.btnSelectAllSuspended.Size = New System.Drawing.Size(70, 28)
        Me.btnSelectAllSuspended.TabIndex = 13
        Me.btnSelectAllSuspended.Text = "全選択"
        Me.btnSelectAllSuspended.UseVisualStyleBackColor = False
        '
        'lstReserveAnOrder
        '
        Me.lstReserveAnOrder.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lstReserveAnOrder.HorizontalScrollbar = True
        Me.lstReserveAnOrder.ItemHeight = 15
        Me.lstReserveAnOrder.Location = New System.Drawing.Point(14, 50)
        Me.lstReserveAnOrder.Name = "lstReserveAnOrder"
        Me.lstReserveAnOrder.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstReserveAnOrder.Size = New System.Drawing.Size(691, 409)
        Me.lstReserveAnOrder.TabIndex = 15
        '
        'btnReleaseAnOrder
        '
        Me.btnReleaseAnOrder.BackColor = System.Drawing.Color.Gainsboro
        Me.btnReleaseAnOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReleaseAnOrder.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReleaseAnOrder.ForeColor = System.Drawing.Color.Black
        Me.btnReleaseAnOrder.Location = New System.Drawing.Point(525, 14)
        Me.btnReleaseAnOrder.Name = "btnReleaseAnOrder"
        Me.btnReleaseAnOrder.Size = New System.Drawing.Size(83, 30)
        Me.btnReleaseAnOrder.TabIndex = 14
        Me.btnReleaseAnOrder.Text = "保留解除"
        Me.btnReleaseAnOrder.UseVisualStyleBackColor = False
        '
        'grbSellesInfo
        '
        Me.grbSellesInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbSellesInfo.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grbSellesInfo.Controls.Add(Me.LabelInfo)
        Me.grbSellesInfo.Controls.Add(Me.txtSuspended)
        Me.grbSellesInfo.Controls.Add(Me.Label14)
        Me.grbSellesInfo.Controls.Add(Me.Label15)
        Me.grbSellesInfo.Controls.Add(Me.txtSyukaTuti)
        Me.grbSellesInfo.Controls.Add(Me.Label1)
        Me.grbSellesInfo.Controls.Add(Me.Label2)
        Me.grbSellesInfo.Controls.Add(Me.GroupBox2)
        Me.grbSellesInfo.Controls.Add(Me.txtDeliveryAttention)
        Me.grbSellesInfo.Controls.Add(Me.txtAddressLetter)
        Me.grbSellesInfo.Controls.Add(Me.txtOrderConfirm)
        Me.grbSellesInfo.Controls.Add(Me.txtOrderSheetPrint)
        Me.grbSellesInfo.Controls.Add(Me.txtRecMail)
        Me.grbSellesInfo.Controls.Add(Me.lblKen05)
        Me.grbSellesInfo.Controls.Add(Me.lblKen04)
        Me.grbSellesInfo.Controls.Add(Me.lblKen03)
        Me.grbSellesInfo.Controls.Add(Me.lblKen02)
        Me.grbSellesInfo.Controls.Add(Me.lblKen01)
        Me.grbSellesInfo.Controls.Add(Me.lblDeliveryAttention)
        Me.grbSellesInfo.Controls.Add(Me.lblAddressLetter)
        Me.grbSellesInfo.Controls.Add(Me.lblOrderConfirm)
        Me.grbSellesInfo.Controls.Add(Me.lblOrderSheetPrint)
        Me.grbSellesInfo.Controls.Add(Me.lblRecMail)
        Me.grbSellesInfo.Controls.Add(Me.btnRecieve)
        Me.grbSellesInfo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grbSellesInfo.Location = New System.Drawing.Point(8, 8)
        Me.grbSellesInfo.Name = "grbSellesInfo"
        Me.grbSellesInfo.Size = New System.Drawing.Size(734, 118)
        Me.grbSellesInfo.TabIndex = 0
        Me.grbSellesInfo.TabStop = False
        Me.grbSellesInfo.Text = "受注処理情報"
        '
        'LabelInfo
        '
        Me.LabelInfo.AutoSize = True
        Me.LabelInfo.Location = New System.Drawing.Point(561, 58)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(0, 15)
        Me.LabelInfo.TabIndex = 60
        '
        'txtSuspended
        '
        Me.txtSuspended.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtSuspended.Location = New System.Drawing.Point(396, 88)
        Me.txtSuspended.Name = "txtSuspended"
        Me.txtSuspended.Size = New System.Drawing.Size(50, 22)
        Me.txtSuspended.TabIndex = 16
        Me.txtSuspended.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(454, 88)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 23)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "件"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(269, 88)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 23)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "保留数"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSyukaTuti
        '
        Me.txtSyukaTuti.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtSyukaTuti.Location = New System.Drawing.Point(396, 64)
        Me.txtSyukaTuti.Name = "txtSyukaTuti"
        Me.txtSyukaTuti.Size = New System.Drawing.Size(50, 22)
        Me.txtSyukaTuti.TabIndex = 15
        Me.txtSyukaTuti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(454, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 23)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "件"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(268, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 23)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "出荷通知未処理"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdoSKU)
        Me.GroupBox2.Controls.Add(Me.rdoDate)
        Me.GroupBox2.Location = New System.Drawing.Point(554, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(166, 36)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        '
        'rdoSKU
        '
        Me.rdoSKU.AutoSize = True
        Me.rdoSKU.Location = New System.Drawing.Point(87, 10)
        Me.rdoSKU.Name = "rdoSKU"
        Me.rdoSKU.Size = New System.Drawing.Size(68, 19)
        Me.rdoSKU.TabIndex = 1
        Me.rdoSKU.TabStop = True
        Me.rdoSKU.Text = "SKU順"
        Me.rdoSKU.UseVisualStyleBackColor = True
        '
        'rdoDate
        '
        Me.rdoDate.AutoSize = True
        Me.rdoDate.Location = New System.Drawing.Point(10, 10)
        Me.rdoDate.Name = "rdoDate"
        Me.rdoDate.Size = New System.Drawing.Size(70, 19)
        Me.rdoDate.TabIndex = 0
        Me.rdoDate.TabStop = True
        Me.rdoDate.Text = "日時順"
        Me.rdoDate.UseVisualStyleBackColor = True
        '
        'txtDeliveryAttention
        '
        Me.txtDeliveryAttention.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtDeliveryAttention.Location = New System.Drawing.Point(396, 40)
        Me.txtDeliveryAttention.Name = "txtDeliveryAttention"
        Me.txtDeliveryAttention.Size = New System.Drawing.Size(50, 22)
        Me.txtDeliveryAttention.TabIndex = 14
        Me.txtDeliveryAttention.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtAddressLetter
        '
        Me.txtAddressLetter.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtAddressLetter.Location = New System.Drawing.Point(146, 64)
        Me.txtAddressLetter.Name = "txtAddressLetter"
        Me.txtAddressLetter.Size = New System.Drawing.Size(50, 22)
        Me.txtAddressLetter.TabIndex = 12
        Me.txtAddressLetter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOrderConfirm
        '
        Me.txtOrderConfirm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtOrderConfirm.Location = New System.Drawing.Point(396, 16)
        Me.txtOrderConfirm.Name = "txtOrderConfirm"
        Me.txtOrderConfirm.Size = New System.Drawing.Size(50, 22)
        Me.txtOrderConfirm.TabIndex = 13
        Me.txtOrderConfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOrderSheetPrint
        '
        Me.txtOrderSheetPrint.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtOrderSheetPrint.Location = New System.Drawing.Point(146, 40)
        Me.txtOrderSheetPrint.Name = "txtOrderSheetPrint"
        Me.txtOrderSheetPrint.Size = New System.Drawing.Size(50, 22)
        Me.txtOrderSheetPrint.TabIndex = 11
        Me.txtOrderSheetPrint.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRecMail
        '
        Me.txtRecMail.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtRecMail.Location = New System.Drawing.Point(146, 16)
        Me.txtRecMail.Name = "txtRecMail"
        Me.txtRecMail.Size = New System.Drawing.Size(50, 22)
        Me.txtRecMail.TabIndex = 10
        Me.txtRecMail.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKen05
        '
        Me.lblKen05.Location = New System.Drawing.Point(454, 40)
        Me.lblKen05.Name = "lblKen05"
        Me.lblKen05.Size = New System.Drawing.Size(24, 23)
        Me.lblKen05.TabIndex = 9
        Me.lblKen05.Text = "件"
        Me.lblKen05.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKen04
        '
        Me.lblKen04.Location = New System.Drawing.Point(204, 64)
        Me.lblKen04.Name = "lblKen04"
        Me.lblKen04.Size = New System.Drawing.Size(24, 23)
        Me.lblKen04.TabIndex = 8
        Me.lblKen04.Text = "件"
        Me.lblKen04.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKen03
        '
        Me.lblKen03.Location = New System.Drawing.Point(454, 16)
        Me.lblKen03.Name = "lblKen03"
        Me.lblKen03.Size = New System.Drawing.Size(24, 23)
        Me.lblKen03.TabIndex = 7
        Me.lblKen03.Text = "件"
        Me.lblKen03.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKen02
        '
        Me.lblKen02.Location = New System.Drawing.Point(204, 40)
        Me.lblKen02.Name = "lblKen02"
        Me.lblKen02.Size = New System.Drawing.Size(24, 23)
        Me.lblKen02.TabIndex = 6
        Me.lblKen02.Text = "件"
        Me.lblKen02.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKen01
        '
        Me.lblKen01.Location = New System.Drawing.Point(204, 16)
        Me.lblKen01.Name = "lblKen01"
        Me.lblKen01.Size = New System.Drawing.Size(24, 23)
        Me.lblKen01.TabIndex = 5
        Me.lblKen01.Text = "件"
        Me.lblKen01.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDeliveryAttention
        '
        Me.lblDeliveryAttention.Location = New System.Drawing.Point(268, 40)
        Me.lblDeliveryAttention.Name = "lblDeliveryAttention"
        Me.lblDeliveryAttention.Size = New System.Drawing.Size(122, 23)
        Me.lblDeliveryAttention.TabIndex = 4
        Me.lblDeliveryAttention.Text = "発送連絡未処理"
        Me.lblDeliveryAttention.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAddressLetter
        '
        Me.lblAddressLetter.Location = New System.Drawing.Point(8, 64)
        Me.lblAddressLetter.Name = "lblAddressLetter"
        Me.lblAddressLetter.Size = New System.Drawing.Size(122, 23)
        Me.lblAddressLetter.TabIndex = 3
        Me.lblAddressLetter.Text = "宛名ラベル未処理"
        Me.lblAddressLetter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOrderConfirm
        '
        Me.lblOrderConfirm.Location = New System.Drawing.Point(268, 16)
        Me.lblOrderConfirm.Name = "lblOrderConfirm"
        Me.lblOrderConfirm.Size = New System.Drawing.Size(122, 23)
        Me.lblOrderConfirm.TabIndex = 2
        Me.lblOrderConfirm.Text = "受注連絡未処理"
        Me.lblOrderConfirm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOrderSheetPrint
        '
        Me.lblOrderSheetPrint.Location = New System.Drawing.Point(8, 40)
        Me.lblOrderSheetPrint.Name = "lblOrderSheetPrint"
        Me.lblOrderSheetPrint.Size = New System.Drawing.Size(130, 23)
        Me.lblOrderSheetPrint.TabIndex = 1
        Me.lblOrderSheetPrint.Text = "納品書印刷未処理"
        Me.lblOrderSheetPrint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRecMail
        '
        Me.lblRecMail.Location = New System.Drawing.Point(8, 16)
        Me.lblRecMail.Name = "lblRecMail"
        Me.lblRecMail.Size = New System.Drawing.Size(100, 23)
        Me.lblRecMail.TabIndex = 0
        Me.lblRecMail.Text = "注文データ数"
        Me.lblRecMail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRecieve
        '
        Me.btnRecieve.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRecieve.BackColor = System.Drawing.Color.Gainsboro
        Me.btnRecieve.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRecieve.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRecieve.ForeColor = System.Drawing.Color.Black
        Me.btnRecieve.Location = New System.Drawing.Point(592, 80)
        Me.btnRecieve.Name = "btnRecieve"
        Me.btnRecieve.Size = New System.Drawing.Size(91, 30)
        Me.btnRecieve.TabIndex = 3
        Me.btnRecieve.Text = "受注"
        Me.btnRecieve.UseVisualStyleBackColor = False
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(614, 670)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(128, 30)
        Me.btnQuit.TabIndex = 20
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'CellReport1
        '
        Me.CellReport1.TemporaryPath = Nothing
        '
        'btnShippingExcel
        '
        Me.btnShippingExcel.BackColor = System.Drawing.Color.Gainsboro
        Me.btnShippingExcel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShippingExcel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShippingExcel.ForeColor = System.Drawing.Color.Black
        Me.btnShippingExcel.Location = New System.Drawing.Point(253, 50)
        Me.btnShippingExcel.Name = "btnShippingExcel"
        Me.btnShippingExcel.Size = New System.Drawing.Size(105, 30)
        Me.btnShippingExcel.TabIndex = 19
        Me.btnShippingExcel.Text = "出荷票Excel"
        Me.btnShippingExcel.UseVisualStyleBackColor = False
        '
        'frmJutyu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(750, 704)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.grbSellesInfo)
        Me.Controls.Add(Me.tbcSelles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJutyu"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "注文管理（自己発送）"
        Me.tbcSelles.ResumeLayout(False)
        Me.tbpOrderMail.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.tbpOrderSheet.ResumeLayout(False)
        Me.tbpOrderSheet.PerformLayout()
        Me.grbOrderSheetInfo.ResumeLayout(False)
        Me.tbpAddressLetter.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.LabelSheet8.ResumeLayout(False)
        Me.tbpOrderConfirm.ResumeLayout(False)
        Me.tbpOrderConfirm.PerformLayout()
        Me.tbpDeliveryAttention.ResumeLayout(False)
        Me.tbpDeliveryAttention.PerformLayout()
        Me.tbpSyukkaTuti.ResumeLayout(False)
        Me.pnlItem.ResumeLayout(False)
        Me.pnlItem.PerformLayout()
        Me.tbpReserveAnOrder.ResumeLayout(False)
        Me.grbSellesInfo.ResumeLayout(False)
        Me.grbSellesInfo.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
