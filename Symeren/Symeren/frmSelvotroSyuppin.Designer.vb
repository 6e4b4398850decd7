Namespace Symeren
Partial Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelvotroSyuppin))
        Me.dgvInputData = New InputDataGridView()
        Me.tabComment = New System.Windows.Forms.TabControl()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.btnTuika = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnF5 = New System.Windows.Forms.Button()
        Me.txtF5 = New System.Windows.Forms.TextBox()
        Me.btnF4 = New System.Windows.Forms.Button()
        Me.txtF4 = New System.Windows.Forms.TextBox()
        Me.btnF3 = New System.Windows.Forms.Button()
        Me.txtF3 = New System.Windows.Forms.TextBox()
        Me.btnF2 = New System.Windows.Forms.Button()
        Me.txtF2 = New System.Windows.Forms.TextBox()
        Me.btnF1 = New System.Windows.Forms.Button()
        Me.txtF1 = New System.Windows.Forms.TextBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSyousaiSettei = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtKakaku = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbConditionAmazon = New System.Windows.Forms.ComboBox()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.numSuryo = New System.Windows.Forms.NumericUpDown()
        Me.lblHaisou = New System.Windows.Forms.Label()
        Me.cmbKaigaiHassou = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbSaitekika = New System.Windows.Forms.ComboBox()
        Me.cmbSiire = New System.Windows.Forms.ComboBox()
        Me.cmbHaisou = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtSKU = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbShipGroup = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.chkCod = New System.Windows.Forms.CheckBox()
        Me.chkCvs = New System.Windows.Forms.CheckBox()
        Me.cmbJogen = New System.Windows.Forms.ComboBox()
        Me.cmbKagen = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbGene = New System.Windows.Forms.ComboBox()
        Me.BtnMailAllR = New System.Windows.Forms.Button()
        Me.BtnMailR = New System.Windows.Forms.Button()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.動画説明はここをクリックToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkMailAll = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnSakujo = New System.Windows.Forms.Button()
        Me.btnHozon = New System.Windows.Forms.Button()
        Me.btnDataGet = New System.Windows.Forms.Button()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AmazonカタログページToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Amazon出品者ページToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.詳細ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.価格最適化処理内容確認表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.一番前にToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.一つ前にToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.一つ後ろにToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.一番後ろにToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuatetiaMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.ツールToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.アップロード確認ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.操作マニュアルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.バージョン情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.エラーログToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblFBAJikohassou = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        CType(Me.dgvInputData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numSuryo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.QuatetiaMenuStrip.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvInputData
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvInputData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvInputData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvInputData.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvInputData.Location = New System.Drawing.Point(12, 36)
        Me.dgvInputData.MultiSelect = False
        Me.dgvInputData.Name = "dgvInputData"
        Me.dgvInputData.ReadOnly = True
        Me.dgvInputData.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvInputData.RowHeadersVisible = False
        Me.dgvInputData.RowTemplate.Height = 21
        Me.dgvInputData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvInputData.Size = New System.Drawing.Size(555, 536)
        Me.dgvInputData.TabIndex = 10
        '
        'tabComment
        '
        Me.tabComment.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabComment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabComment.Location = New System.Drawing.Point(593, 64)
        Me.tabComment.Name = "tabComment"
        Me.tabComment.SelectedIndex = 0
        Me.tabComment.Size = New System.Drawing.Size(400, 154)
        Me.tabComment.TabIndex = 2
        '
        'txtInput
        '
        Me.txtInput.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtInput.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtInput.Location = New System.Drawing.Point(716, 35)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(222, 22)
        Me.txtInput.TabIndex = 0
        '
        'btnTuika
        '
        Me.btnTuika.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTuika.BackColor = System.Drawing.Color.Gainsboro
        Me.btnTuika.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTuika.Location = New System.Drawing.Point(946, 33)
        Me.btnTuika.Name = "btnTuika"
        Me.btnTuika.Size = New System.Drawing.Size(46, 26)
        Me.btnTuika.TabIndex = 1
        Me.btnTuika.Text = "追加"
        Me.btnTuika.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnF5)
        Me.GroupBox2.Controls.Add(Me.txtF5)
        Me.GroupBox2.Controls.Add(Me.btnF4)
        Me.GroupBox2.Controls.Add(Me.txtF4)
        Me.GroupBox2.Controls.Add(Me.btnF3)
        Me.GroupBox2.Controls.Add(Me.txtF3)
        Me.GroupBox2.Controls.Add(Me.btnF2)
        Me.GroupBox2.Controls.Add(Me.txtF2)
        Me.GroupBox2.Controls.Add(Me.btnF1)
        Me.GroupBox2.Controls.Add(Me.txtF1)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(380, 190)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'btnF5
        '
        Me.btnF5.BackColor = System.Drawing.Color.Gainsboro
        Me.btnF5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnF5.Location = New System.Drawing.Point(12, 146)
        Me.btnF5.Name = "btnF5"
        Me.btnF5.Size = New System.Drawing.Size(40, 30)
        Me.btnF5.TabIndex = 8
        Me.btnF5.Text = "F5"
        Me.btnF5.UseVisualStyleBackColor = False
        '
        'txtF5
        '
        Me.txtF5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF5.Location = New System.Drawing.Point(60, 151)
        Me.txtF5.Name = "txtF5"
        Me.txtF5.Size = New System.Drawing.Size(300, 22)
        Me.txtF5.TabIndex = 9
        '
        'btnF4
        '
        Me.btnF4.BackColor = System.Drawing.Color.Gainsboro
        Me.btnF4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnF4.Location = New System.Drawing.Point(12, 114)
        Me.btnF4.Name = "btnF4"
        Me.btnF4.Size = New System.Drawing.Size(40, 30)
        Me.btnF4.TabIndex = 6
        Me.btnF4.Text = "F4"
        Me.btnF4.UseVisualStyleBackColor = False
        '
        'txtF4
        '
        Me.txtF4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF4.Location = New System.Drawing.Point(60, 119)
        Me.txtF4.Name = "txtF4"
        Me.txtF4.Size = New System.Drawing.Size(300, 22)
        Me.txtF4.TabIndex = 7
        '
        'btnF3
        '
        Me.btnF3.BackColor = System.Drawing.Color.Gainsboro
        Me.btnF3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnF3.Location = New System.Drawing.Point(12, 82)
        Me.btnF3.Name = "btnF3"
        Me.btnF3.Size = New System.Drawing.Size(40, 30)
        Me.btnF3.TabIndex = 4
        Me.btnF3.Text = "F3"
        Me.btnF3.UseVisualStyleBackColor = False
        '
        'txtF3
        '
        Me.txtF3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF3.Location = New System.Drawing.Point(60, 87)
        Me.txtF3.Name = "txtF3"
        Me.txtF3.Size = New System.Drawing.Size(300, 22)
        Me.txtF3.TabIndex = 5
        '
        'btnF2
        '
        Me.btnF2.BackColor = System.Drawing.Color.Gainsboro
        Me.btnF2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnF2.Location = New System.Drawing.Point(12, 50)
        Me.btnF2.Name = "btnF2"
        Me.btnF2.Size = New System.Drawing.Size(40, 30)
        Me.btnF2.TabIndex = 2
        Me.btnF2.Text = "F2"
        Me.btnF2.UseVisualStyleBackColor = False
        '
        'txtF2
        '
        Me.txtF2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF2.Location = New System.Drawing.Point(60, 55)
        Me.txtF2.Name = "txtF2"
        Me.txtF2.Size = New System.Drawing.Size(300, 22)
        Me.txtF2.TabIndex = 3
        '
        'btnF1
        '
        Me.btnF1.BackColor = System.Drawing.Color.Gainsboro
        Me.btnF1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnF1.Location = New System.Drawing.Point(12, 18)
        Me.btnF1.Name = "btnF1"
        Me.btnF1.Size = New System.Drawing.Size(40, 30)
        Me.btnF1.TabIndex = 0
        Me.btnF1.Text = "F1"
        Me.btnF1.UseVisualStyleBackColor = False
        '
        'txtF1
        '
        Me.txtF1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF1.Location = New System.Drawing.Point(60, 23)
        Me.txtF1.Name = "txtF1"
        Me.txtF1.Size = New System.Drawing.Size(300, 22)
        Me.txtF1.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.Gainsboro
        Me.btnClose.Location = New System.Drawing.Point(908, 710)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(82, 30)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnSyousaiSettei
        '
        Me.btnSyousaiSettei.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSyousaiSettei.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSyousaiSettei.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSyousaiSettei.Location = New System.Drawing.Point(767, 710)
        Me.btnSyousaiSettei.Name = "btnSyousaiSettei"
        Me.btnSyousaiSettei.Size = New System.Drawing.Size(82, 30)
        Me.btnSyousaiSettei.TabIndex = 5
        Me.btnSyousaiSettei.Text = "詳細設定"
        Me.btnSyousaiSettei.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(634, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 15)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "JAN/ASIN"
        '
        'txtKakaku
        '
        Me.txtKakaku.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtKakaku.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtKakaku.Location = New System.Drawing.Point(67, 106)
        Me.txtKakaku.Name = "txtKakaku"
        Me.txtKakaku.Size = New System.Drawing.Size(114, 22)
        Me.txtKakaku.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 107)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "出品価格"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(18, 285)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "海外発送"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbConditionAmazon
        '
        Me.cmbConditionAmazon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConditionAmazon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbConditionAmazon.FormattingEnabled = True
        Me.cmbConditionAmazon.Items.AddRange(New Object() {"11(新品)", "1(Ｕほ)", "2(Ｕ非)", "3(Ｕ良)", "4(Ｕ可)", "5(Ｃほ)", "6(Ｃ非)", "7(Ｃ良)", "8(Ｃ可)", "10(再生品)"})
        Me.cmbConditionAmazon.Location = New System.Drawing.Point(269, 45)
        Me.cmbConditionAmazon.Name = "cmbConditionAmazon"
        Me.cmbConditionAmazon.Size = New System.Drawing.Size(99, 23)
        Me.cmbConditionAmazon.TabIndex = 2
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(9, 45)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(130, 23)
        Me.cmbCategory.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(5, 165)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 23)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "下限価格"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(219, 163)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 23)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "上限価格"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 133)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 23)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "仕入金額"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(219, 133)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 23)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "出品数量"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numSuryo
        '
        Me.numSuryo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numSuryo.Location = New System.Drawing.Point(294, 136)
        Me.numSuryo.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numSuryo.Name = "numSuryo"
        Me.numSuryo.Size = New System.Drawing.Size(71, 22)
        Me.numSuryo.TabIndex = 7
        '
        'lblHaisou
        '
        Me.lblHaisou.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblHaisou.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHaisou.Location = New System.Drawing.Point(6, 193)
        Me.lblHaisou.Name = "lblHaisou"
        Me.lblHaisou.Size = New System.Drawing.Size(61, 23)
        Me.lblHaisou.TabIndex = 17
        Me.lblHaisou.Text = "送料"
        Me.lblHaisou.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbKaigaiHassou
        '
        Me.cmbKaigaiHassou.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKaigaiHassou.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbKaigaiHassou.Items.AddRange(New Object() {"11　国内発送のみ配送可", "12　アジア全域に配送可", "13　アジア、北米、ヨーロッパ全域に配送可", "14　海外全域に配送可"})
        Me.cmbKaigaiHassou.Location = New System.Drawing.Point(91, 280)
        Me.cmbKaigaiHassou.Name = "cmbKaigaiHassou"
        Me.cmbKaigaiHassou.Size = New System.Drawing.Size(270, 21)
        Me.cmbKaigaiHassou.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(218, 103)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 23)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "価格最適化"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbSaitekika
        '
        Me.cmbSaitekika.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSaitekika.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSaitekika.FormattingEnabled = True
        Me.cmbSaitekika.Items.AddRange(New Object() {"する", "しない"})
        Me.cmbSaitekika.Location = New System.Drawing.Point(293, 105)
        Me.cmbSaitekika.Name = "cmbSaitekika"
        Me.cmbSaitekika.Size = New System.Drawing.Size(72, 23)
        Me.cmbSaitekika.TabIndex = 5
        '
        'cmbSiire
        '
        Me.cmbSiire.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSiire.FormattingEnabled = True
        Me.cmbSiire.Location = New System.Drawing.Point(67, 135)
        Me.cmbSiire.Name = "cmbSiire"
        Me.cmbSiire.Size = New System.Drawing.Size(114, 23)
        Me.cmbSiire.TabIndex = 6
        '
        'cmbHaisou
        '
        Me.cmbHaisou.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbHaisou.FormattingEnabled = True
        Me.cmbHaisou.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbHaisou.Location = New System.Drawing.Point(67, 196)
        Me.cmbHaisou.Name = "cmbHaisou"
        Me.cmbHaisou.Size = New System.Drawing.Size(114, 23)
        Me.cmbHaisou.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(10, 79)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "SKU"
        '
        'txtSKU
        '
        Me.txtSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSKU.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSKU.Location = New System.Drawing.Point(67, 76)
        Me.txtSKU.Name = "txtSKU"
        Me.txtSKU.Size = New System.Drawing.Size(300, 22)
        Me.txtSKU.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmbShipGroup)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.lblTitle)
        Me.GroupBox1.Controls.Add(Me.chkCod)
        Me.GroupBox1.Controls.Add(Me.chkCvs)
        Me.GroupBox1.Controls.Add(Me.cmbJogen)
        Me.GroupBox1.Controls.Add(Me.cmbKagen)
        Me.GroupBox1.Controls.Add(Me.cmbSaitekika)
        Me.GroupBox1.Controls.Add(Me.numSuryo)
        Me.GroupBox1.Controls.Add(Me.cmbConditionAmazon)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtSKU)
        Me.GroupBox1.Controls.Add(Me.cmbHaisou)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cmbSiire)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtKakaku)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cmbKaigaiHassou)
        Me.GroupBox1.Controls.Add(Me.lblHaisou)
        Me.GroupBox1.Controls.Add(Me.cmbCategory)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(380, 308)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'cmbShipGroup
        '
        Me.cmbShipGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShipGroup.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbShipGroup.Items.AddRange(New Object() {"11　国内発送のみ配送可", "12　アジア全域に配送可", "13　アジア、北米、ヨーロッパ全域に配送可", "14　海外全域に配送可"})
        Me.cmbShipGroup.Location = New System.Drawing.Point(91, 250)
        Me.cmbShipGroup.Name = "cmbShipGroup"
        Me.cmbShipGroup.Size = New System.Drawing.Size(270, 21)
        Me.cmbShipGroup.TabIndex = 36
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(18, 255)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(74, 13)
        Me.Label15.TabIndex = 37
        Me.Label15.Text = "配送パターン"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(10, 19)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(51, 15)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "タイトル"
        '
        'lblTitle
        '
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(67, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(305, 24)
        Me.lblTitle.TabIndex = 32
        '
        'chkCod
        '
        Me.chkCod.AutoSize = True
        Me.chkCod.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.chkCod.Location = New System.Drawing.Point(193, 228)
        Me.chkCod.Name = "chkCod"
        Me.chkCod.Size = New System.Drawing.Size(127, 17)
        Me.chkCod.TabIndex = 12
        Me.chkCod.Text = "代引き決済対象外"
        Me.chkCod.UseVisualStyleBackColor = True
        '
        'chkCvs
        '
        Me.chkCvs.AutoSize = True
        Me.chkCvs.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.chkCvs.Location = New System.Drawing.Point(28, 228)
        Me.chkCvs.Name = "chkCvs"
        Me.chkCvs.Size = New System.Drawing.Size(129, 17)
        Me.chkCvs.TabIndex = 11
        Me.chkCvs.Text = "コンビニ決済対象外"
        Me.chkCvs.UseVisualStyleBackColor = True
        '
        'cmbJogen
        '
        Me.cmbJogen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbJogen.FormattingEnabled = True
        Me.cmbJogen.Location = New System.Drawing.Point(291, 165)
        Me.cmbJogen.Name = "cmbJogen"
        Me.cmbJogen.Size = New System.Drawing.Size(74, 23)
        Me.cmbJogen.TabIndex = 9
        '
        'cmbKagen
        '
        Me.cmbKagen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbKagen.FormattingEnabled = True
        Me.cmbKagen.Location = New System.Drawing.Point(67, 166)
        Me.cmbKagen.Name = "cmbKagen"
        Me.cmbKagen.Size = New System.Drawing.Size(114, 23)
        Me.cmbKagen.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(162, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Amazonｺﾝﾃﾞｨｼｮﾝ"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(34, 93)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(207, 15)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "カテゴリー未取得時選択カテゴリー"
        '
        'cmbGene
        '
        Me.cmbGene.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGene.FormattingEnabled = True
        Me.cmbGene.Location = New System.Drawing.Point(37, 111)
        Me.cmbGene.Name = "cmbGene"
        Me.cmbGene.Size = New System.Drawing.Size(131, 23)
        Me.cmbGene.TabIndex = 14
        '
        'BtnMailAllR
        '
        Me.BtnMailAllR.Location = New System.Drawing.Point(213, 243)
        Me.BtnMailAllR.Name = "BtnMailAllR"
        Me.BtnMailAllR.Size = New System.Drawing.Size(131, 23)
        Me.BtnMailAllR.TabIndex = 16
        Me.BtnMailAllR.Text = "メール全受信取得"
        Me.BtnMailAllR.UseVisualStyleBackColor = True
        '
        'BtnMailR
        '
        Me.BtnMailR.ContextMenuStrip = Me.ContextMenuStrip3
        Me.BtnMailR.Location = New System.Drawing.Point(37, 33)
        Me.BtnMailR.Name = "BtnMailR"
        Me.BtnMailR.Size = New System.Drawing.Size(131, 30)
        Me.BtnMailR.TabIndex = 15
        Me.BtnMailR.Text = "メール受信取得"
        Me.ToolTip1.SetToolTip(Me.BtnMailR, "右クリックで、動画説明を表示します。")
        Me.BtnMailR.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.動画説明はここをクリックToolStripMenuItem})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip3"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(192, 26)
        '
        '動画説明はここをクリックToolStripMenuItem
        '
        Me.動画説明はここをクリックToolStripMenuItem.Name = "動画説明はここをクリックToolStripMenuItem"
        Me.動画説明はここをクリックToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.動画説明はここをクリックToolStripMenuItem.Text = "動画説明はここをクリック"
        '
        'chkMailAll
        '
        Me.chkMailAll.AutoSize = True
        Me.chkMailAll.Location = New System.Drawing.Point(198, 245)
        Me.chkMailAll.Name = "chkMailAll"
        Me.chkMailAll.Size = New System.Drawing.Size(135, 19)
        Me.chkMailAll.TabIndex = 27
        Me.chkMailAll.Text = "メール全受信取得"
        Me.chkMailAll.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Panel1.Controls.Add(Me.btnSakujo)
        Me.Panel1.Controls.Add(Me.btnHozon)
        Me.Panel1.Location = New System.Drawing.Point(592, 576)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(397, 36)
        Me.Panel1.TabIndex = 0
        '
        'btnSakujo
        '
        Me.btnSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSakujo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSakujo.Location = New System.Drawing.Point(37, 3)
        Me.btnSakujo.Name = "btnSakujo"
        Me.btnSakujo.Size = New System.Drawing.Size(101, 30)
        Me.btnSakujo.TabIndex = 1
        Me.btnSakujo.Text = "削除"
        Me.btnSakujo.UseVisualStyleBackColor = False
        '
        'btnHozon
        '
        Me.btnHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHozon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHozon.Location = New System.Drawing.Point(255, 3)
        Me.btnHozon.Name = "btnHozon"
        Me.btnHozon.Size = New System.Drawing.Size(102, 30)
        Me.btnHozon.TabIndex = 0
        Me.btnHozon.Text = "修正・保存"
        Me.btnHozon.UseVisualStyleBackColor = False
        '
        'btnDataGet
        '
        Me.btnDataGet.BackColor = System.Drawing.Color.Gainsboro
        Me.btnDataGet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDataGet.Location = New System.Drawing.Point(10, 44)
        Me.btnDataGet.Name = "btnDataGet"
        Me.btnDataGet.Size = New System.Drawing.Size(125, 35)
        Me.btnDataGet.TabIndex = 0
        Me.btnDataGet.Text = "データ取得"
        Me.btnDataGet.UseVisualStyleBackColor = False
        '
        'btnUpload
        '
        Me.btnUpload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpload.BackColor = System.Drawing.Color.Gainsboro
        Me.btnUpload.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpload.Location = New System.Drawing.Point(259, 44)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(131, 35)
        Me.btnUpload.TabIndex = 1
        Me.btnUpload.Text = "アップロード"
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AmazonカタログページToolStripMenuItem, Me.Amazon出品者ページToolStripMenuItem, Me.詳細ToolStripMenuItem1, Me.削除ToolStripMenuItem1, Me.価格最適化処理内容確認表示ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(243, 114)
        '
        'AmazonカタログページToolStripMenuItem
        '
        Me.AmazonカタログページToolStripMenuItem.Name = "AmazonカタログページToolStripMenuItem"
        Me.AmazonカタログページToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.AmazonカタログページToolStripMenuItem.Text = "Amazon カタログページ"
        '
        'Amazon出品者ページToolStripMenuItem
        '
        Me.Amazon出品者ページToolStripMenuItem.Name = "Amazon出品者ページToolStripMenuItem"
        Me.Amazon出品者ページToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.Amazon出品者ページToolStripMenuItem.Text = "Amazon 出品者ページ"
        '
        '詳細ToolStripMenuItem1
        '
        Me.詳細ToolStripMenuItem1.Name = "詳細ToolStripMenuItem1"
        Me.詳細ToolStripMenuItem1.Size = New System.Drawing.Size(242, 22)
        Me.詳細ToolStripMenuItem1.Text = "詳細"
        '
        '削除ToolStripMenuItem1
        '
        Me.削除ToolStripMenuItem1.Name = "削除ToolStripMenuItem1"
        Me.削除ToolStripMenuItem1.Size = New System.Drawing.Size(242, 22)
        Me.削除ToolStripMenuItem1.Text = "削除"
        '
        '価格最適化処理内容確認表示ToolStripMenuItem
        '
        Me.価格最適化処理内容確認表示ToolStripMenuItem.Name = "価格最適化処理内容確認表示ToolStripMenuItem"
        Me.価格最適化処理内容確認表示ToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.価格最適化処理内容確認表示ToolStripMenuItem.Text = "「価格最適化処理内容確認」表示"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.一番前にToolStripMenuItem, Me.一つ前にToolStripMenuItem, Me.一つ後ろにToolStripMenuItem, Me.一番後ろにToolStripMenuItem, Me.削除ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(129, 114)
        '
        '一番前にToolStripMenuItem
        '
        Me.一番前にToolStripMenuItem.Name = "一番前にToolStripMenuItem"
        Me.一番前にToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.一番前にToolStripMenuItem.Text = "一番前に"
        '
        '一つ前にToolStripMenuItem
        '
        Me.一つ前にToolStripMenuItem.Name = "一つ前にToolStripMenuItem"
        Me.一つ前にToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.一つ前にToolStripMenuItem.Text = "一つ前に"
        '
        '一つ後ろにToolStripMenuItem
        '
        Me.一つ後ろにToolStripMenuItem.Name = "一つ後ろにToolStripMenuItem"
        Me.一つ後ろにToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.一つ後ろにToolStripMenuItem.Text = "一つ後ろに"
        '
        '一番後ろにToolStripMenuItem
        '
        Me.一番後ろにToolStripMenuItem.Name = "一番後ろにToolStripMenuItem"
        Me.一番後ろにToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.一番後ろにToolStripMenuItem.Text = "一番後ろに"
        '
        '削除ToolStripMenuItem
        '
        Me.削除ToolStripMenuItem.Name = "削除ToolStripMenuItem"
        Me.削除ToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.削除ToolStripMenuItem.Text = "削除"
        '
        'QuatetiaMenuStrip
        '
        Me.QuatetiaMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ツールToolStripMenuItem, Me.ヘルプToolStripMenuItem})
        Me.QuatetiaMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.QuatetiaMenuStrip.Name = "QuatetiaMenuStrip"
        Me.QuatetiaMenuStrip.Size = New System.Drawing.Size(1000, 24)
        Me.QuatetiaMenuStrip.TabIndex = 8
        Me.QuatetiaMenuStrip.Text = "MenuStrip1"
        '
        'ツールToolStripMenuItem
        '
        Me.ツールToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.アップロード確認ToolStripMenuItem})
        Me.ツールToolStripMenuItem.Name = "ツールToolStripMenuItem"
        Me.ツールToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.ツールToolStripMenuItem.Text = "ツール"
        '
        'アップロード確認ToolStripMenuItem
        '
        Me.アップロード確認ToolStripMenuItem.Name = "アップロード確認ToolStripMenuItem"
        Me.アップロード確認ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.アップロード確認ToolStripMenuItem.Text = "アップロード確認"
        '
        'ヘルプToolStripMenuItem
        '
        Me.ヘルプToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.操作マニュアルToolStripMenuItem, Me.バージョン情報ToolStripMenuItem, Me.エラーログToolStripMenuItem})
        Me.ヘルプToolStripMenuItem.Name = "ヘルプToolStripMenuItem"
        Me.ヘルプToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ヘルプToolStripMenuItem.Text = "ヘルプ"
        '
        '操作マニュアルToolStripMenuItem
        '
        Me.操作マニュアルToolStripMenuItem.Name = "操作マニュアルToolStripMenuItem"
        Me.操作マニュアルToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.操作マニュアルToolStripMenuItem.Text = "操作マニュアル"
        '
        'バージョン情報ToolStripMenuItem
        '
        Me.バージョン情報ToolStripMenuItem.Name = "バージョン情報ToolStripMenuItem"
        Me.バージョン情報ToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.バージョン情報ToolStripMenuItem.Text = "バージョン情報"
        '
        'エラーログToolStripMenuItem
        '
        Me.エラーログToolStripMenuItem.Name = "エラーログToolStripMenuItem"
        Me.エラーログToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.エラーログToolStripMenuItem.Text = "エラーログ"
        '
        'lblFBAJikohassou
        '
        Me.lblFBAJikohassou.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFBAJikohassou.AutoSize = True
        Me.lblFBAJikohassou.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblFBAJikohassou.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFBAJikohassou.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblFBAJikohassou.Location = New System.Drawing.Point(857, 0)
        Me.lblFBAJikohassou.Name = "lblFBAJikohassou"
        Me.lblFBAJikohassou.Size = New System.Drawing.Size(72, 27)
        Me.lblFBAJikohassou.TabIndex = 9
        Me.lblFBAJikohassou.Text = "ＦＢＡ"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Panel2.Controls.Add(Me.btnUpload)
        Me.Panel2.Controls.Add(Me.btnDataGet)
        Me.Panel2.Location = New System.Drawing.Point(592, 618)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(397, 86)
        Me.Panel2.TabIndex = 4
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(592, 224)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(400, 346)
        Me.TabControl1.TabIndex = 14
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(392, 317)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "コメント編集"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(392, 317)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "個別編集"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage3.Controls.Add(Me.BtnMailAllR)
        Me.TabPage3.Controls.Add(Me.BtnMailR)
        Me.TabPage3.Controls.Add(Me.chkMailAll)
        Me.TabPage3.Controls.Add(Me.cmbGene)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(392, 317)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "メール取り込み"
        '
        'frmSelvotroSyuppin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(1000, 747)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblFBAJikohassou)
        Me.Controls.Add(Me.QuatetiaMenuStrip)
        Me.Controls.Add(Me.btnSyousaiSettei)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.tabComment)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnTuika)
        Me.Controls.Add(Me.dgvInputData)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.QuatetiaMenuStrip
        Me.MinimumSize = New System.Drawing.Size(16, 786)
        Me.Name = "frmSelvotroSyuppin"
        Me.Text = "疾風出品"
        CType(Me.dgvInputData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numSuryo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.QuatetiaMenuStrip.ResumeLayout(False)
        Me.QuatetiaMenuStrip.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
