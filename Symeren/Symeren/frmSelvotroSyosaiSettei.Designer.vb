Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelvotroSyosaiSettei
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelvotroSyosaiSettei))
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.cmbCondition = New System.Windows.Forms.ComboBox()
        Me.btnCommentSakujo = New System.Windows.Forms.Button()
        Me.btnHozon = New System.Windows.Forms.Button()
        Me.lstCategory = New System.Windows.Forms.ListBox()
        Me.txtCategory = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtSKU = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnCategoryHozon = New System.Windows.Forms.Button()
        Me.btnSakujo = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnHojoComment = New System.Windows.Forms.Button()
        Me.cmbHojoCategory = New System.Windows.Forms.ComboBox()
        Me.txtF5 = New System.Windows.Forms.TextBox()
        Me.txtF4 = New System.Windows.Forms.TextBox()
        Me.txtF3 = New System.Windows.Forms.TextBox()
        Me.txtF2 = New System.Windows.Forms.TextBox()
        Me.txtF1 = New System.Windows.Forms.TextBox()
        Me.clbSiireKingaku = New System.Windows.Forms.CheckedListBox()
        Me.txtSiireKingaku = New System.Windows.Forms.TextBox()
        Me.btnSiireSakujo = New System.Windows.Forms.Button()
        Me.btnSiireHozon = New System.Windows.Forms.Button()
        Me.clbHaisouryou = New System.Windows.Forms.CheckedListBox()
        Me.txtHaisouryou = New System.Windows.Forms.TextBox()
        Me.btnHaisouSakujo = New System.Windows.Forms.Button()
        Me.btnHaisouHozon = New System.Windows.Forms.Button()
        Me.clbKaigaiHassou = New System.Windows.Forms.CheckedListBox()
        Me.chkQuatetiaCsv = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.clbJogenKakaku = New System.Windows.Forms.CheckedListBox()
        Me.txtJogen = New System.Windows.Forms.TextBox()
        Me.btnJogenSakujo = New System.Windows.Forms.Button()
        Me.btnJogenHozon = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.clbKagenKakaku = New System.Windows.Forms.CheckedListBox()
        Me.txtKagen = New System.Windows.Forms.TextBox()
        Me.btnKagenSakujo = New System.Windows.Forms.Button()
        Me.btnKagenHozon = New System.Windows.Forms.Button()
        Me.chkZenkaku = New System.Windows.Forms.CheckBox()
        Me.chkAutoTuika = New System.Windows.Forms.CheckBox()
        Me.cmbSKU = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.grpKakakusettei = New System.Windows.Forms.GroupBox()
        Me.lblSaiyasneBai = New System.Windows.Forms.Label()
        Me.cmbSaiyasune_rate = New System.Windows.Forms.ComboBox()
        Me.lblSaiyasune_midasi = New System.Windows.Forms.Label()
        Me.lblSinpinBai = New System.Windows.Forms.Label()
        Me.cmbSinpin_rate = New System.Windows.Forms.ComboBox()
        Me.lblSinpin_midasi = New System.Windows.Forms.Label()
        Me.btnMWSTest = New System.Windows.Forms.Button()
        Me.btnSellerIDTest = New System.Windows.Forms.Button()
        Me.grbAMPLogon = New System.Windows.Forms.GroupBox()
        Me.chkMWS = New System.Windows.Forms.CheckBox()
        Me.txtSellerID = New System.Windows.Forms.TextBox()
        Me.lblsallerID = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.chkQuatetiaPopUseSsl = New System.Windows.Forms.CheckBox()
        Me.txtPopPort = New System.Windows.Forms.TextBox()
        Me.txtPortNumber = New System.Windows.Forms.Label()
        Me.txtPopServer = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnMailTest = New System.Windows.Forms.Button()
        Me.btnMailHozon = New System.Windows.Forms.Button()
        Me.txtMailPassword = New System.Windows.Forms.TextBox()
        Me.txtMailAddress = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblFBAJikohassou = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.カテゴリコメント = New System.Windows.Forms.TabPage()
        Me.既定値 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.cmbShipGroup = New System.Windows.Forms.ComboBox()
        Me.その他 = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.grpKakakusettei.SuspendLayout()
        Me.grbAMPLogon.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.カテゴリコメント.SuspendLayout()
        Me.既定値.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.その他.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(6, 46)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(334, 124)
        Me.txtComment.TabIndex = 2
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(6, 18)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(160, 23)
        Me.cmbCategory.TabIndex = 0
        '
        'cmbCondition
        '
        Me.cmbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCondition.FormattingEnabled = True
        Me.cmbCondition.Items.AddRange(New Object() {"新品", "Ｕほ", "Ｕ非", "Ｕ良", "Ｕ可", "Ｃほ", "Ｃ非", "Ｃ良", "Ｃ可"})
        Me.cmbCondition.Location = New System.Drawing.Point(172, 18)
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(168, 23)
        Me.cmbCondition.TabIndex = 1
        '
        'btnCommentSakujo
        '
        Me.btnCommentSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCommentSakujo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCommentSakujo.Location = New System.Drawing.Point(203, 178)
        Me.btnCommentSakujo.Name = "btnCommentSakujo"
        Me.btnCommentSakujo.Size = New System.Drawing.Size(50, 23)
        Me.btnCommentSakujo.TabIndex = 3
        Me.btnCommentSakujo.Text = "削除"
        Me.btnCommentSakujo.UseVisualStyleBackColor = False
        '
        'btnHozon
        '
        Me.btnHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHozon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHozon.Location = New System.Drawing.Point(271, 178)
        Me.btnHozon.Name = "btnHozon"
        Me.btnHozon.Size = New System.Drawing.Size(68, 23)
        Me.btnHozon.TabIndex = 4
        Me.btnHozon.Text = "保存"
        Me.btnHozon.UseVisualStyleBackColor = False
        '
        'lstCategory
        '
        Me.lstCategory.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstCategory.FormattingEnabled = True
        Me.lstCategory.ItemHeight = 15
        Me.lstCategory.Location = New System.Drawing.Point(6, 46)
        Me.lstCategory.Name = "lstCategory"
        Me.lstCategory.Size = New System.Drawing.Size(139, 124)
        Me.lstCategory.TabIndex = 1
        '
        'txtCategory
        '
        Me.txtCategory.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCategory.Location = New System.Drawing.Point(6, 19)
        Me.txtCategory.Name = "txtCategory"
        Me.txtCategory.Size = New System.Drawing.Size(139, 22)
        Me.txtCategory.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtSKU)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtComment)
        Me.GroupBox1.Controls.Add(Me.cmbCategory)
        Me.GroupBox1.Controls.Add(Me.cmbCondition)
        Me.GroupBox1.Controls.Add(Me.btnHozon)
        Me.GroupBox1.Controls.Add(Me.btnCommentSakujo)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(346, 209)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "コメント・SKUプレフィックス登録"
        '
        'txtSKU
        '
        Me.txtSKU.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSKU.Location = New System.Drawing.Point(111, 178)
        Me.txtSKU.MaxLength = 8
        Me.txtSKU.Name = "txtSKU"
        Me.txtSKU.Size = New System.Drawing.Size(66, 22)
        Me.txtSKU.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 178)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 23)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "SKUプレフィックス"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnCategoryHozon)
        Me.GroupBox2.Controls.Add(Me.btnSakujo)
        Me.GroupBox2.Controls.Add(Me.lstCategory)
        Me.GroupBox2.Controls.Add(Me.txtCategory)
        Me.GroupBox2.Location = New System.Drawing.Point(355, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(151, 209)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "カテゴリー登録"
        '
        'btnCategoryHozon
        '
        Me.btnCategoryHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCategoryHozon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCategoryHozon.Location = New System.Drawing.Point(77, 178)
        Me.btnCategoryHozon.Name = "btnCategoryHozon"
        Me.btnCategoryHozon.Size = New System.Drawing.Size(68, 23)
        Me.btnCategoryHozon.TabIndex = 3
        Me.btnCategoryHozon.Text = "保存"
        Me.btnCategoryHozon.UseVisualStyleBackColor = False
        '
        'btnSakujo
        '
        Me.btnSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSakujo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSakujo.Location = New System.Drawing.Point(6, 178)
        Me.btnSakujo.Name = "btnSakujo"
        Me.btnSakujo.Size = New System.Drawing.Size(50, 23)
        Me.btnSakujo.TabIndex = 2
        Me.btnSakujo.Text = "削除"
        Me.btnSakujo.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.Gainsboro
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(801, 429)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnHojoComment)
        Me.GroupBox3.Controls.Add(Me.cmbHojoCategory)
        Me.GroupBox3.Controls.Add(Me.txtF5)
        Me.GroupBox3.Controls.Add(Me.txtF4)
        Me.GroupBox3.Controls.Add(Me.txtF3)
        Me.GroupBox3.Controls.Add(Me.txtF2)
        Me.GroupBox3.Controls.Add(Me.txtF1)
        Me.GroupBox3.Location = New System.Drawing.Point(512, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(351, 209)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "補助コメント登録"
        '
        'btnHojoComment
        '
        Me.btnHojoComment.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHojoComment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHojoComment.Location = New System.Drawing.Point(267, 178)
        Me.btnHojoComment.Name = "btnHojoComment"
        Me.btnHojoComment.Size = New System.Drawing.Size(75, 23)
        Me.btnHojoComment.TabIndex = 6
        Me.btnHojoComment.Text = "保存"
        Me.btnHojoComment.UseVisualStyleBackColor = False
        '
        'cmbHojoCategory
        '
        Me.cmbHojoCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHojoCategory.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbHojoCategory.FormattingEnabled = True
        Me.cmbHojoCategory.Location = New System.Drawing.Point(6, 18)
        Me.cmbHojoCategory.Name = "cmbHojoCategory"
        Me.cmbHojoCategory.Size = New System.Drawing.Size(336, 23)
        Me.cmbHojoCategory.TabIndex = 0
        '
        'txtF5
        '
        Me.txtF5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF5.Location = New System.Drawing.Point(6, 148)
        Me.txtF5.Name = "txtF5"
        Me.txtF5.Size = New System.Drawing.Size(336, 22)
        Me.txtF5.TabIndex = 5
        '
        'txtF4
        '
        Me.txtF4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF4.Location = New System.Drawing.Point(6, 122)
        Me.txtF4.Name = "txtF4"
        Me.txtF4.Size = New System.Drawing.Size(336, 22)
        Me.txtF4.TabIndex = 4
        '
        'txtF3
        '
        Me.txtF3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF3.Location = New System.Drawing.Point(6, 96)
        Me.txtF3.Name = "txtF3"
        Me.txtF3.Size = New System.Drawing.Size(336, 22)
        Me.txtF3.TabIndex = 3
        '
        'txtF2
        '
        Me.txtF2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF2.Location = New System.Drawing.Point(6, 70)
        Me.txtF2.Name = "txtF2"
        Me.txtF2.Size = New System.Drawing.Size(336, 22)
        Me.txtF2.TabIndex = 2
        '
        'txtF1
        '
        Me.txtF1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtF1.Location = New System.Drawing.Point(6, 44)
        Me.txtF1.Name = "txtF1"
        Me.txtF1.Size = New System.Drawing.Size(336, 22)
        Me.txtF1.TabIndex = 1
        '
        'clbSiireKingaku
        '
        Me.clbSiireKingaku.FormattingEnabled = True
        Me.clbSiireKingaku.Location = New System.Drawing.Point(7, 21)
        Me.clbSiireKingaku.Name = "clbSiireKingaku"
        Me.clbSiireKingaku.Size = New System.Drawing.Size(121, 89)
        Me.clbSiireKingaku.TabIndex = 1
        '
        'txtSiireKingaku
        '
        Me.txtSiireKingaku.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSiireKingaku.Location = New System.Drawing.Point(7, 117)
        Me.txtSiireKingaku.Name = "txtSiireKingaku"
        Me.txtSiireKingaku.Size = New System.Drawing.Size(121, 22)
        Me.txtSiireKingaku.TabIndex = 2
        '
        'btnSiireSakujo
        '
        Me.btnSiireSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSiireSakujo.Location = New System.Drawing.Point(7, 142)
        Me.btnSiireSakujo.Name = "btnSiireSakujo"
        Me.btnSiireSakujo.Size = New System.Drawing.Size(50, 23)
        Me.btnSiireSakujo.TabIndex = 3
        Me.btnSiireSakujo.Text = "削除"
        Me.btnSiireSakujo.UseVisualStyleBackColor = False
        '
        'btnSiireHozon
        '
        Me.btnSiireHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSiireHozon.Location = New System.Drawing.Point(75, 142)
        Me.btnSiireHozon.Name = "btnSiireHozon"
        Me.btnSiireHozon.Size = New System.Drawing.Size(50, 23)
        Me.btnSiireHozon.TabIndex = 4
        Me.btnSiireHozon.Text = "追加"
        Me.btnSiireHozon.UseVisualStyleBackColor = False
        '
        'clbHaisouryou
        '
        Me.clbHaisouryou.FormattingEnabled = True
        Me.clbHaisouryou.Location = New System.Drawing.Point(6, 22)
        Me.clbHaisouryou.Name = "clbHaisouryou"
        Me.clbHaisouryou.Size = New System.Drawing.Size(122, 89)
        Me.clbHaisouryou.TabIndex = 1
        '
        'txtHaisouryou
        '
        Me.txtHaisouryou.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHaisouryou.Location = New System.Drawing.Point(6, 117)
        Me.txtHaisouryou.Name = "txtHaisouryou"
        Me.txtHaisouryou.Size = New System.Drawing.Size(122, 22)
        Me.txtHaisouryou.TabIndex = 2
        '
        'btnHaisouSakujo
        '
        Me.btnHaisouSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHaisouSakujo.Location = New System.Drawing.Point(6, 142)
        Me.btnHaisouSakujo.Name = "btnHaisouSakujo"
        Me.btnHaisouSakujo.Size = New System.Drawing.Size(50, 23)
        Me.btnHaisouSakujo.TabIndex = 3
        Me.btnHaisouSakujo.Text = "削除"
        Me.btnHaisouSakujo.UseVisualStyleBackColor = False
        '
        'btnHaisouHozon
        '
        Me.btnHaisouHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHaisouHozon.Location = New System.Drawing.Point(74, 142)
        Me.btnHaisouHozon.Name = "btnHaisouHozon"
        Me.btnHaisouHozon.Size = New System.Drawing.Size(50, 23)
        Me.btnHaisouHozon.TabIndex = 4
        Me.btnHaisouHozon.Text = "追加"
        Me.btnHaisouHozon.UseVisualStyleBackColor = False
        '
        'clbKaigaiHassou
        '
        Me.clbKaigaiHassou.FormattingEnabled = True
        Me.clbKaigaiHassou.Items.AddRange(New Object() {"11" & Global.Microsoft.VisualBasic.ChrW(12288) & "国内発送のみ配送可", "12" & Global.Microsoft.VisualBasic.ChrW(12288) & "アジア全域に配送可", "13" & Global.Microsoft.VisualBasic.ChrW(12288) & "アジア、北米、ヨーロッパ全域に配送可", "14" & Global.Microsoft.VisualBasic.ChrW(12288) & "海外全域に配送可"})
        Me.clbKaigaiHassou.Location = New System.Drawing.Point(6, 26)
        Me.clbKaigaiHassou.Name = "clbKaigaiHassou"
        Me.clbKaigaiHassou.Size = New System.Drawing.Size(285, 72)
        Me.clbKaigaiHassou.Sorted = True
        Me.clbKaigaiHassou.TabIndex = 1
        '
        'chkQuatetiaCsv
        '
        Me.chkQuatetiaCsv.AutoSize = True
        Me.chkQuatetiaCsv.Location = New System.Drawing.Point(25, 99)
        Me.chkQuatetiaCsv.Name = "chkQuatetiaCsv"
        Me.chkQuatetiaCsv.Size = New System.Drawing.Size(86, 19)
        Me.chkQuatetiaCsv.TabIndex = 9
        Me.chkQuatetiaCsv.Text = "疾風連動"
        Me.chkQuatetiaCsv.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.clbJogenKakaku)
        Me.GroupBox9.Controls.Add(Me.txtJogen)
        Me.GroupBox9.Controls.Add(Me.btnJogenSakujo)
        Me.GroupBox9.Controls.Add(Me.btnJogenHozon)
        Me.GroupBox9.Location = New System.Drawing.Point(444, 16)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(134, 170)
        Me.GroupBox9.TabIndex = 8
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "上限価格"
        '
        'clbJogenKakaku
        '
        Me.clbJogenKakaku.FormattingEnabled = True
        Me.clbJogenKakaku.Location = New System.Drawing.Point(6, 22)
        Me.clbJogenKakaku.Name = "clbJogenKakaku"
        Me.clbJogenKakaku.Size = New System.Drawing.Size(122, 89)
        Me.clbJogenKakaku.TabIndex = 1
        '
        'txtJogen
        '
        Me.txtJogen.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtJogen.Location = New System.Drawing.Point(6, 117)
        Me.txtJogen.Name = "txtJogen"
        Me.txtJogen.Size = New System.Drawing.Size(122, 22)
        Me.txtJogen.TabIndex = 2
        '
        'btnJogenSakujo
        '
        Me.btnJogenSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnJogenSakujo.Location = New System.Drawing.Point(6, 142)
        Me.btnJogenSakujo.Name = "btnJogenSakujo"
        Me.btnJogenSakujo.Size = New System.Drawing.Size(50, 23)
        Me.btnJogenSakujo.TabIndex = 3
        Me.btnJogenSakujo.Text = "削除"
        Me.btnJogenSakujo.UseVisualStyleBackColor = False
        '
        'btnJogenHozon
        '
        Me.btnJogenHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnJogenHozon.Location = New System.Drawing.Point(74, 142)
        Me.btnJogenHozon.Name = "btnJogenHozon"
        Me.btnJogenHozon.Size = New System.Drawing.Size(50, 23)
        Me.btnJogenHozon.TabIndex = 4
        Me.btnJogenHozon.Text = "追加"
        Me.btnJogenHozon.UseVisualStyleBackColor = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.clbKagenKakaku)
        Me.GroupBox8.Controls.Add(Me.txtKagen)
        Me.GroupBox8.Controls.Add(Me.btnKagenSakujo)
        Me.GroupBox8.Controls.Add(Me.btnKagenHozon)
        Me.GroupBox8.Location = New System.Drawing.Point(301, 16)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(134, 170)
        Me.GroupBox8.TabIndex = 7
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "下限価格"
        '
        'clbKagenKakaku
        '
        Me.clbKagenKakaku.FormattingEnabled = True
        Me.clbKagenKakaku.Location = New System.Drawing.Point(6, 22)
        Me.clbKagenKakaku.Name = "clbKagenKakaku"
        Me.clbKagenKakaku.Size = New System.Drawing.Size(122, 89)
        Me.clbKagenKakaku.TabIndex = 1
        '
        'txtKagen
        '
        Me.txtKagen.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKagen.Location = New System.Drawing.Point(6, 117)
        Me.txtKagen.Name = "txtKagen"
        Me.txtKagen.Size = New System.Drawing.Size(122, 22)
        Me.txtKagen.TabIndex = 2
        '
        'btnKagenSakujo
        '
        Me.btnKagenSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnKagenSakujo.Location = New System.Drawing.Point(6, 142)
        Me.btnKagenSakujo.Name = "btnKagenSakujo"
        Me.btnKagenSakujo.Size = New System.Drawing.Size(50, 23)
        Me.btnKagenSakujo.TabIndex = 3
        Me.btnKagenSakujo.Text = "削除"
        Me.btnKagenSakujo.UseVisualStyleBackColor = False
        '
        'btnKagenHozon
        '
        Me.btnKagenHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnKagenHozon.Location = New System.Drawing.Point(74, 142)
        Me.btnKagenHozon.Name = "btnKagenHozon"
        Me.btnKagenHozon.Size = New System.Drawing.Size(50, 23)
        Me.btnKagenHozon.TabIndex = 4
        Me.btnKagenHozon.Text = "追加"
        Me.btnKagenHozon.UseVisualStyleBackColor = False
        '
        'chkZenkaku
        '
        Me.chkZenkaku.AutoSize = True
        Me.chkZenkaku.Location = New System.Drawing.Point(25, 77)
        Me.chkZenkaku.Name = "chkZenkaku"
        Me.chkZenkaku.Size = New System.Drawing.Size(101, 19)
        Me.chkZenkaku.TabIndex = 6
        Me.chkZenkaku.Text = "全角入力可"
        Me.chkZenkaku.UseVisualStyleBackColor = True
        '
        'chkAutoTuika
        '
        Me.chkAutoTuika.AutoSize = True
        Me.chkAutoTuika.Location = New System.Drawing.Point(25, 55)
        Me.chkAutoTuika.Name = "chkAutoTuika"
        Me.chkAutoTuika.Size = New System.Drawing.Size(174, 19)
        Me.chkAutoTuika.TabIndex = 5
        Me.chkAutoTuika.Text = "バーコード入力自動追加"
        Me.chkAutoTuika.UseVisualStyleBackColor = True
        '
        'cmbSKU
        '
        Me.cmbSKU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSKU.FormattingEnabled = True
        Me.cmbSKU.Items.AddRange(New Object() {"１．YYYYMMDD", "２．すべて許可"})
        Me.cmbSKU.Location = New System.Drawing.Point(52, 29)
        Me.cmbSKU.Name = "cmbSKU"
        Me.cmbSKU.Size = New System.Drawing.Size(162, 23)
        Me.cmbSKU.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 23)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "SKU"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.GroupBox7.Controls.Add(Me.clbKaigaiHassou)
        Me.GroupBox7.Location = New System.Drawing.Point(15, 202)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(297, 109)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "海外発送"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.clbSiireKingaku)
        Me.GroupBox5.Controls.Add(Me.txtSiireKingaku)
        Me.GroupBox5.Controls.Add(Me.btnSiireSakujo)
        Me.GroupBox5.Controls.Add(Me.btnSiireHozon)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 16)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(134, 170)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "仕入金額"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.clbHaisouryou)
        Me.GroupBox6.Controls.Add(Me.txtHaisouryou)
        Me.GroupBox6.Controls.Add(Me.btnHaisouSakujo)
        Me.GroupBox6.Controls.Add(Me.btnHaisouHozon)
        Me.GroupBox6.Location = New System.Drawing.Point(158, 16)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(134, 170)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "配送料"
        '
        'grpKakakusettei
        '
        Me.grpKakakusettei.Controls.Add(Me.lblSaiyasneBai)
        Me.grpKakakusettei.Controls.Add(Me.cmbSaiyasune_rate)
        Me.grpKakakusettei.Controls.Add(Me.lblSaiyasune_midasi)
        Me.grpKakakusettei.Controls.Add(Me.lblSinpinBai)
        Me.grpKakakusettei.Controls.Add(Me.cmbSinpin_rate)
        Me.grpKakakusettei.Controls.Add(Me.lblSinpin_midasi)
        Me.grpKakakusettei.Location = New System.Drawing.Point(7, 505)
        Me.grpKakakusettei.Name = "grpKakakusettei"
        Me.grpKakakusettei.Size = New System.Drawing.Size(196, 78)
        Me.grpKakakusettei.TabIndex = 5
        Me.grpKakakusettei.TabStop = False
        Me.grpKakakusettei.Text = "出品価格設定"
        '
        'lblSaiyasneBai
        '
        Me.lblSaiyasneBai.AutoSize = True
        Me.lblSaiyasneBai.Location = New System.Drawing.Point(153, 52)
        Me.lblSaiyasneBai.Name = "lblSaiyasneBai"
        Me.lblSaiyasneBai.Size = New System.Drawing.Size(17, 12)
        Me.lblSaiyasneBai.TabIndex = 5
        Me.lblSaiyasneBai.Text = "倍"
        '
        'cmbSaiyasune_rate
        '
        Me.cmbSaiyasune_rate.FormattingEnabled = True
        Me.cmbSaiyasune_rate.Items.AddRange(New Object() {"1.5", "2", "2.5", "3", "3.5"})
        Me.cmbSaiyasune_rate.Location = New System.Drawing.Point(77, 49)
        Me.cmbSaiyasune_rate.Name = "cmbSaiyasune_rate"
        Me.cmbSaiyasune_rate.Size = New System.Drawing.Size(70, 20)
        Me.cmbSaiyasune_rate.TabIndex = 4
        '
        'lblSaiyasune_midasi
        '
        Me.lblSaiyasune_midasi.AutoSize = True
        Me.lblSaiyasune_midasi.Location = New System.Drawing.Point(13, 52)
        Me.lblSaiyasune_midasi.Name = "lblSaiyasune_midasi"
        Me.lblSaiyasune_midasi.Size = New System.Drawing.Size(51, 12)
        Me.lblSaiyasune_midasi.TabIndex = 3
        Me.lblSaiyasune_midasi.Text = "最安値の"
        '
        'lblSinpinBai
        '
        Me.lblSinpinBai.AutoSize = True
        Me.lblSinpinBai.Location = New System.Drawing.Point(153, 23)
        Me.lblSinpinBai.Name = "lblSinpinBai"
        Me.lblSinpinBai.Size = New System.Drawing.Size(17, 12)
        Me.lblSinpinBai.TabIndex = 2
        Me.lblSinpinBai.Text = "倍"
        '
        'cmbSinpin_rate
        '
        Me.cmbSinpin_rate.FormattingEnabled = True
        Me.cmbSinpin_rate.Items.AddRange(New Object() {"1.5", "2", "2.5", "3", "3.5"})
        Me.cmbSinpin_rate.Location = New System.Drawing.Point(77, 18)
        Me.cmbSinpin_rate.Name = "cmbSinpin_rate"
        Me.cmbSinpin_rate.Size = New System.Drawing.Size(70, 20)
        Me.cmbSinpin_rate.TabIndex = 1
        '
        'lblSinpin_midasi
        '
        Me.lblSinpin_midasi.AutoSize = True
        Me.lblSinpin_midasi.Location = New System.Drawing.Point(13, 23)
        Me.lblSinpin_midasi.Name = "lblSinpin_midasi"
        Me.lblSinpin_midasi.Size = New System.Drawing.Size(39, 12)
        Me.lblSinpin_midasi.TabIndex = 0
        Me.lblSinpin_midasi.Text = "新品の"
        '
        'btnMWSTest
        '
        Me.btnMWSTest.BackColor = System.Drawing.Color.Gainsboro
        Me.btnMWSTest.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMWSTest.Location = New System.Drawing.Point(136, 18)
        Me.btnMWSTest.Name = "btnMWSTest"
        Me.btnMWSTest.Size = New System.Drawing.Size(122, 23)
        Me.btnMWSTest.TabIndex = 1
        Me.btnMWSTest.Text = "ＭＷＳ接続テスト"
        Me.btnMWSTest.UseVisualStyleBackColor = False
        '
        'btnSellerIDTest
        '
        Me.btnSellerIDTest.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSellerIDTest.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSellerIDTest.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSellerIDTest.Location = New System.Drawing.Point(260, 48)
        Me.btnSellerIDTest.Name = "btnSellerIDTest"
        Me.btnSellerIDTest.Size = New System.Drawing.Size(122, 23)
        Me.btnSellerIDTest.TabIndex = 4
        Me.btnSellerIDTest.Text = "セラーＩＤ確認テスト"
        Me.btnSellerIDTest.UseVisualStyleBackColor = False
        '
        'grbAMPLogon
        '
        Me.grbAMPLogon.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grbAMPLogon.Controls.Add(Me.btnMWSTest)
        Me.grbAMPLogon.Controls.Add(Me.chkMWS)
        Me.grbAMPLogon.Controls.Add(Me.btnSellerIDTest)
        Me.grbAMPLogon.Controls.Add(Me.txtSellerID)
        Me.grbAMPLogon.Controls.Add(Me.lblsallerID)
        Me.grbAMPLogon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grbAMPLogon.Location = New System.Drawing.Point(273, 505)
        Me.grbAMPLogon.Name = "grbAMPLogon"
        Me.grbAMPLogon.Size = New System.Drawing.Size(461, 78)
        Me.grbAMPLogon.TabIndex = 6
        Me.grbAMPLogon.TabStop = False
        Me.grbAMPLogon.Text = "  [MWS設定]  "
        '
        'chkMWS
        '
        Me.chkMWS.AutoSize = True
        Me.chkMWS.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.chkMWS.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMWS.Location = New System.Drawing.Point(24, 22)
        Me.chkMWS.Name = "chkMWS"
        Me.chkMWS.Size = New System.Drawing.Size(106, 17)
        Me.chkMWS.TabIndex = 0
        Me.chkMWS.Text = "MWS設定完了"
        Me.chkMWS.UseVisualStyleBackColor = False
        '
        'txtSellerID
        '
        Me.txtSellerID.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSellerID.Location = New System.Drawing.Point(75, 49)
        Me.txtSellerID.Name = "txtSellerID"
        Me.txtSellerID.ReadOnly = True
        Me.txtSellerID.Size = New System.Drawing.Size(179, 22)
        Me.txtSellerID.TabIndex = 3
        '
        'lblsallerID
        '
        Me.lblsallerID.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblsallerID.Location = New System.Drawing.Point(16, 48)
        Me.lblsallerID.Name = "lblsallerID"
        Me.lblsallerID.Size = New System.Drawing.Size(128, 23)
        Me.lblsallerID.TabIndex = 2
        Me.lblsallerID.Text = "セラーID"
        Me.lblsallerID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.chkQuatetiaPopUseSsl)
        Me.GroupBox10.Controls.Add(Me.txtPopPort)
        Me.GroupBox10.Controls.Add(Me.txtPortNumber)
        Me.GroupBox10.Controls.Add(Me.txtPopServer)
        Me.GroupBox10.Controls.Add(Me.Label9)
        Me.GroupBox10.Controls.Add(Me.btnMailTest)
        Me.GroupBox10.Controls.Add(Me.btnMailHozon)
        Me.GroupBox10.Controls.Add(Me.txtMailPassword)
        Me.GroupBox10.Controls.Add(Me.txtMailAddress)
        Me.GroupBox10.Controls.Add(Me.Label8)
        Me.GroupBox10.Controls.Add(Me.Label6)
        Me.GroupBox10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox10.Location = New System.Drawing.Point(31, 223)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(683, 117)
        Me.GroupBox10.TabIndex = 4
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "メール受信設定"
        '
        'chkQuatetiaPopUseSsl
        '
        Me.chkQuatetiaPopUseSsl.AutoSize = True
        Me.chkQuatetiaPopUseSsl.Location = New System.Drawing.Point(513, 48)
        Me.chkQuatetiaPopUseSsl.Name = "chkQuatetiaPopUseSsl"
        Me.chkQuatetiaPopUseSsl.Size = New System.Drawing.Size(73, 19)
        Me.chkQuatetiaPopUseSsl.TabIndex = 11
        Me.chkQuatetiaPopUseSsl.Text = "SSLあり"
        Me.chkQuatetiaPopUseSsl.UseVisualStyleBackColor = True
        '
        'txtPopPort
        '
        Me.txtPopPort.Location = New System.Drawing.Point(437, 46)
        Me.txtPopPort.Name = "txtPopPort"
        Me.txtPopPort.Size = New System.Drawing.Size(59, 22)
        Me.txtPopPort.TabIndex = 7
        '
        'txtPortNumber
        '
        Me.txtPortNumber.AutoSize = True
        Me.txtPortNumber.Location = New System.Drawing.Point(352, 49)
        Me.txtPortNumber.Name = "txtPortNumber"
        Me.txtPortNumber.Size = New System.Drawing.Size(80, 15)
        Me.txtPortNumber.TabIndex = 6
        Me.txtPortNumber.Text = "ポート番号："
        '
        'txtPopServer
        '
        Me.txtPopServer.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPopServer.Location = New System.Drawing.Point(110, 46)
        Me.txtPopServer.Name = "txtPopServer"
        Me.txtPopServer.Size = New System.Drawing.Size(236, 22)
        Me.txtPopServer.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 15)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "POPサーバー："
        '
        'btnMailTest
        '
        Me.btnMailTest.BackColor = System.Drawing.Color.Gainsboro
        Me.btnMailTest.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMailTest.Location = New System.Drawing.Point(513, 76)
        Me.btnMailTest.Name = "btnMailTest"
        Me.btnMailTest.Size = New System.Drawing.Size(78, 23)
        Me.btnMailTest.TabIndex = 8
        Me.btnMailTest.Text = "受信テスト"
        Me.btnMailTest.UseVisualStyleBackColor = False
        '
        'btnMailHozon
        '
        Me.btnMailHozon.BackColor = System.Drawing.Color.Gainsboro
        Me.btnMailHozon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMailHozon.Location = New System.Drawing.Point(600, 76)
        Me.btnMailHozon.Name = "btnMailHozon"
        Me.btnMailHozon.Size = New System.Drawing.Size(50, 23)
        Me.btnMailHozon.TabIndex = 9
        Me.btnMailHozon.Text = "保存"
        Me.btnMailHozon.UseVisualStyleBackColor = False
        '
        'txtMailPassword
        '
        Me.txtMailPassword.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailPassword.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtMailPassword.Location = New System.Drawing.Point(437, 19)
        Me.txtMailPassword.Name = "txtMailPassword"
        Me.txtMailPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtMailPassword.Size = New System.Drawing.Size(213, 18)
        Me.txtMailPassword.TabIndex = 5
        Me.txtMailPassword.UseSystemPasswordChar = True
        '
        'txtMailAddress
        '
        Me.txtMailAddress.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtMailAddress.Location = New System.Drawing.Point(110, 18)
        Me.txtMailAddress.Name = "txtMailAddress"
        Me.txtMailAddress.Size = New System.Drawing.Size(236, 22)
        Me.txtMailAddress.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(360, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 15)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "パスワード："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 15)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "ログインID："
        '
        'lblFBAJikohassou
        '
        Me.lblFBAJikohassou.Font = New System.Drawing.Font("MS UI Gothic", 69.0!, System.Drawing.FontStyle.Bold)
        Me.lblFBAJikohassou.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblFBAJikohassou.Location = New System.Drawing.Point(191, 418)
        Me.lblFBAJikohassou.Name = "lblFBAJikohassou"
        Me.lblFBAJikohassou.Size = New System.Drawing.Size(495, 84)
        Me.lblFBAJikohassou.TabIndex = 32
        Me.lblFBAJikohassou.Text = "ＦＢＡ"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.カテゴリコメント)
        Me.TabControl1.Controls.Add(Me.既定値)
        Me.TabControl1.Controls.Add(Me.その他)
        Me.TabControl1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(1, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(877, 403)
        Me.TabControl1.TabIndex = 33
        '
        'カテゴリコメント
        '
        Me.カテゴリコメント.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.カテゴリコメント.Controls.Add(Me.GroupBox1)
        Me.カテゴリコメント.Controls.Add(Me.GroupBox2)
        Me.カテゴリコメント.Controls.Add(Me.GroupBox3)
        Me.カテゴリコメント.Location = New System.Drawing.Point(4, 25)
        Me.カテゴリコメント.Name = "カテゴリコメント"
        Me.カテゴリコメント.Padding = New System.Windows.Forms.Padding(3)
        Me.カテゴリコメント.Size = New System.Drawing.Size(869, 374)
        Me.カテゴリコメント.TabIndex = 0
        Me.カテゴリコメント.Text = "カテゴリ・コメント"
        '
        '既定値
        '
        Me.既定値.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.既定値.Controls.Add(Me.GroupBox12)
        Me.既定値.Controls.Add(Me.GroupBox7)
        Me.既定値.Controls.Add(Me.GroupBox5)
        Me.既定値.Controls.Add(Me.GroupBox9)
        Me.既定値.Controls.Add(Me.GroupBox6)
        Me.既定値.Controls.Add(Me.GroupBox8)
        Me.既定値.Location = New System.Drawing.Point(4, 25)
        Me.既定値.Name = "既定値"
        Me.既定値.Padding = New System.Windows.Forms.Padding(3)
        Me.既定値.Size = New System.Drawing.Size(869, 374)
        Me.既定値.TabIndex = 1
        Me.既定値.Text = "既定値"
        '
        'GroupBox12
        '
        Me.GroupBox12.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.GroupBox12.Controls.Add(Me.cmbShipGroup)
        Me.GroupBox12.Location = New System.Drawing.Point(15, 315)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(297, 47)
        Me.GroupBox12.TabIndex = 11
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "配送パターン"
        '
        'cmbShipGroup
        '
        Me.cmbShipGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShipGroup.FormattingEnabled = True
        Me.cmbShipGroup.Location = New System.Drawing.Point(31, 18)
        Me.cmbShipGroup.Name = "cmbShipGroup"
        Me.cmbShipGroup.Size = New System.Drawing.Size(254, 23)
        Me.cmbShipGroup.TabIndex = 15
        '
        'その他
        '
        Me.その他.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.その他.Controls.Add(Me.GroupBox11)
        Me.その他.Controls.Add(Me.GroupBox10)
        Me.その他.Location = New System.Drawing.Point(4, 25)
        Me.その他.Name = "その他"
        Me.その他.Padding = New System.Windows.Forms.Padding(3)
        Me.その他.Size = New System.Drawing.Size(869, 374)
        Me.その他.TabIndex = 2
        Me.その他.Text = "その他"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cmbSKU)
        Me.GroupBox11.Controls.Add(Me.chkZenkaku)
        Me.GroupBox11.Controls.Add(Me.chkQuatetiaCsv)
        Me.GroupBox11.Controls.Add(Me.chkAutoTuika)
        Me.GroupBox11.Controls.Add(Me.Label3)
        Me.GroupBox11.Location = New System.Drawing.Point(31, 26)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(310, 139)
        Me.GroupBox11.TabIndex = 10
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "動作設定"
        '
        'frmSelvotroSyosaiSettei
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(890, 594)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblFBAJikohassou)
        Me.Controls.Add(Me.grbAMPLogon)
        Me.Controls.Add(Me.grpKakakusettei)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelvotroSyosaiSettei"
        Me.Text = "詳細設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.grpKakakusettei.ResumeLayout(False)
        Me.grpKakakusettei.PerformLayout()
        Me.grbAMPLogon.ResumeLayout(False)
        Me.grbAMPLogon.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.カテゴリコメント.ResumeLayout(False)
        Me.既定値.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.その他.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents btnCommentSakujo As System.Windows.Forms.Button
    Friend WithEvents btnHozon As System.Windows.Forms.Button
    Friend WithEvents lstCategory As System.Windows.Forms.ListBox
    Friend WithEvents txtCategory As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCategoryHozon As System.Windows.Forms.Button
    Friend WithEvents btnSakujo As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtF5 As System.Windows.Forms.TextBox
    Friend WithEvents txtF4 As System.Windows.Forms.TextBox
    Friend WithEvents txtF3 As System.Windows.Forms.TextBox
    Friend WithEvents txtF2 As System.Windows.Forms.TextBox
    Friend WithEvents txtF1 As System.Windows.Forms.TextBox
    Friend WithEvents btnHojoComment As System.Windows.Forms.Button
    Friend WithEvents cmbHojoCategory As System.Windows.Forms.ComboBox
    Friend WithEvents clbSiireKingaku As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtSiireKingaku As System.Windows.Forms.TextBox
    Friend WithEvents btnSiireSakujo As System.Windows.Forms.Button
    Friend WithEvents btnSiireHozon As System.Windows.Forms.Button
    Friend WithEvents clbHaisouryou As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtHaisouryou As System.Windows.Forms.TextBox
    Friend WithEvents btnHaisouSakujo As System.Windows.Forms.Button
    Friend WithEvents btnHaisouHozon As System.Windows.Forms.Button
    Friend WithEvents clbKaigaiHassou As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSKU As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkAutoTuika As System.Windows.Forms.CheckBox
    Friend WithEvents chkZenkaku As System.Windows.Forms.CheckBox
    Friend WithEvents grpKakakusettei As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSinpin_rate As System.Windows.Forms.ComboBox
    Friend WithEvents lblSinpin_midasi As System.Windows.Forms.Label
    Friend WithEvents lblSaiyasneBai As System.Windows.Forms.Label
    Friend WithEvents cmbSaiyasune_rate As System.Windows.Forms.ComboBox
    Friend WithEvents lblSaiyasune_midasi As System.Windows.Forms.Label
    Friend WithEvents lblSinpinBai As System.Windows.Forms.Label
    Friend WithEvents btnMWSTest As System.Windows.Forms.Button
    Friend WithEvents btnSellerIDTest As System.Windows.Forms.Button
    Friend WithEvents grbAMPLogon As System.Windows.Forms.GroupBox
    Friend WithEvents chkMWS As System.Windows.Forms.CheckBox
    Friend WithEvents txtSellerID As System.Windows.Forms.TextBox
    Friend WithEvents lblsallerID As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents clbKagenKakaku As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtKagen As System.Windows.Forms.TextBox
    Friend WithEvents btnKagenSakujo As System.Windows.Forms.Button
    Friend WithEvents btnKagenHozon As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents clbJogenKakaku As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtJogen As System.Windows.Forms.TextBox
    Friend WithEvents btnJogenSakujo As System.Windows.Forms.Button
    Friend WithEvents btnJogenHozon As System.Windows.Forms.Button
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMailPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtMailAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnMailHozon As System.Windows.Forms.Button
    Friend WithEvents btnMailTest As System.Windows.Forms.Button
    Friend WithEvents txtPopServer As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPortNumber As System.Windows.Forms.Label
    Friend WithEvents txtPopPort As System.Windows.Forms.TextBox
    Friend WithEvents lblFBAJikohassou As System.Windows.Forms.Label
    Friend WithEvents chkQuatetiaCsv As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents カテゴリコメント As System.Windows.Forms.TabPage
    Friend WithEvents 既定値 As System.Windows.Forms.TabPage
    Friend WithEvents その他 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbShipGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtSKU As TextBox
    Friend WithEvents chkQuatetiaPopUseSsl As System.Windows.Forms.CheckBox
End Class
End Namespace
