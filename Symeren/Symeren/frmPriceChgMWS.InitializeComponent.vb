Imports System.Data.OleDb
Imports System.Threading
Imports VBReport
Imports Symeren.CoreComponent
Imports Newtonsoft.Json
Imports System.Net.Http

Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Timer intervals are in milliseconds: 10 * 1000 is 10 seconds.
    ''' </summary>

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPriceChgMWS))
        Me.btnStart = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnUpLoad = New System.Windows.Forms.Button()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.chkAutoUpload = New System.Windows.Forms.CheckBox()
        Me.btnExcell = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnCansel = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btnSymerenRegiste = New System.Windows.Forms.Button()
        Me.chkAutoShutDown = New System.Windows.Forms.CheckBox()
        Me.chkRenzokuSaitekika = New System.Windows.Forms.CheckBox()
        Me.numSaitekikaKankaku = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gpbRenzoku = New System.Windows.Forms.GroupBox()
        Me.lblProcess = New System.Windows.Forms.Label()
        Me.btnAllDelite = New System.Windows.Forms.Button()
        Me.chkkasaijo = New System.Windows.Forms.CheckBox()
        Me.btnLimit = New System.Windows.Forms.Button()
        Me.btnNoLimit = New System.Windows.Forms.Button()
        Me.btnSetKaSaiJo = New System.Windows.Forms.Button()
        Me.btnClearKaSaiJo = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.chkDivision = New System.Windows.Forms.CheckBox()
        Me.chkSuccessively = New System.Windows.Forms.CheckBox()
        Me.chkFastDB = New System.Windows.Forms.CheckBox()
        Me.rdoFontSmall = New System.Windows.Forms.RadioButton()
        Me.rdoFontLarge = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.chkFbaUpdate = New System.Windows.Forms.CheckBox()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSaitekikaKankaku, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbRenzoku.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.Gainsboro
        Me.btnStart.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStart.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnStart.Location = New System.Drawing.Point(5, 6)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(101, 24)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "スタート"
        Me.ToolTip1.SetToolTip(Me.btnStart, "ここから「価格最適化」を行います。")
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'DataGrid1
        '
        Me.DataGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGrid1.CaptionFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(4, 86)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(1000, 575)
        Me.DataGrid1.TabIndex = 15
        Me.DataGrid1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.DataGrid1, "「スタート」を押すと「価格最適化」を始めます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "「絞り込み」は必要ありません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "状況に合わせて「絞り込み」をお使いください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(900, 669)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(104, 24)
        Me.btnQuit.TabIndex = 35
        Me.btnQuit.Text = "閉じる"
        '
        'btnUpLoad
        '
        Me.btnUpLoad.BackColor = System.Drawing.Color.Gainsboro
        Me.btnUpLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUpLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUpLoad.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpLoad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnUpLoad.Location = New System.Drawing.Point(326, 6)
        Me.btnUpLoad.Name = "btnUpLoad"
        Me.btnUpLoad.Size = New System.Drawing.Size(101, 24)
        Me.btnUpLoad.TabIndex = 3
        Me.btnUpLoad.Text = "アップロード"
        Me.ToolTip1.SetToolTip(Me.btnUpLoad, "「価格最適化」の結果をアマゾンに送付します。")
        Me.btnUpLoad.UseVisualStyleBackColor = False
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3, Me.MenuItem5, Me.MenuItem6})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Amazonカタログページ"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "Amazon出品者ページ"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "価格最適化処理内容確認"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "1行目"
        '
        'chkAutoUpload
        '
        Me.chkAutoUpload.Location = New System.Drawing.Point(651, 7)
        Me.chkAutoUpload.Name = "chkAutoUpload"
        Me.chkAutoUpload.Size = New System.Drawing.Size(159, 24)
        Me.chkAutoUpload.TabIndex = 6
        Me.chkAutoUpload.Text = "最適化後自動アップロード"
        '
        'btnExcell
        '
        Me.btnExcell.BackColor = System.Drawing.Color.Gainsboro
        Me.btnExcell.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExcell.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExcell.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExcell.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnExcell.Location = New System.Drawing.Point(219, 6)
        Me.btnExcell.Name = "btnExcell"
        Me.btnExcell.Size = New System.Drawing.Size(101, 24)
        Me.btnExcell.TabIndex = 2
        Me.btnExcell.Text = "エクセル出力"
        Me.ToolTip1.SetToolTip(Me.btnExcell, "「価格最適化」の結果一覧をエクセル用に出力します。")
        Me.btnExcell.UseVisualStyleBackColor = False
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.Location = New System.Drawing.Point(28, 669)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(968, 24)
        Me.lblInfo.TabIndex = 39
        '
        'btnCansel
        '
        Me.btnCansel.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCansel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCansel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCansel.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCansel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCansel.Location = New System.Drawing.Point(112, 6)
        Me.btnCansel.Name = "btnCansel"
        Me.btnCansel.Size = New System.Drawing.Size(101, 24)
        Me.btnCansel.TabIndex = 1
        Me.btnCansel.Text = "キャンセル"
        Me.btnCansel.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(4, 59)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(993, 21)
        Me.ProgressBar1.TabIndex = 14
        '
        'btnSymerenRegiste
        '
        Me.btnSymerenRegiste.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSymerenRegiste.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSymerenRegiste.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSymerenRegiste.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSymerenRegiste.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSymerenRegiste.Location = New System.Drawing.Point(433, 6)
        Me.btnSymerenRegiste.Name = "btnSymerenRegiste"
        Me.btnSymerenRegiste.Size = New System.Drawing.Size(101, 24)
        Me.btnSymerenRegiste.TabIndex = 4
        Me.btnSymerenRegiste.Text = "ＤＢ登録"
        Me.ToolTip1.SetToolTip(Me.btnSymerenRegiste, "「価格最適化」の結果をせど楽のデータベースにのみ保存します。")
        Me.btnSymerenRegiste.UseVisualStyleBackColor = False
        '
        'chkAutoShutDown
        '
        Me.chkAutoShutDown.Enabled = False
        Me.chkAutoShutDown.Location = New System.Drawing.Point(651, 36)
        Me.chkAutoShutDown.Name = "chkAutoShutDown"
        Me.chkAutoShutDown.Size = New System.Drawing.Size(135, 18)
        Me.chkAutoShutDown.TabIndex = 13
        Me.chkAutoShutDown.Text = "アップロード後PC終了"
        '
        'chkRenzokuSaitekika
        '
        Me.chkRenzokuSaitekika.Location = New System.Drawing.Point(7, 8)
        Me.chkRenzokuSaitekika.Name = "chkRenzokuSaitekika"
        Me.chkRenzokuSaitekika.Size = New System.Drawing.Size(109, 24)
        Me.chkRenzokuSaitekika.TabIndex = 0
        Me.chkRenzokuSaitekika.Text = "連続価格最適化"
        '
        'numSaitekikaKankaku
        '
        Me.numSaitekikaKankaku.Enabled = False
        Me.numSaitekikaKankaku.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.numSaitekikaKankaku.Location = New System.Drawing.Point(7, 34)
        Me.numSaitekikaKankaku.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.numSaitekikaKankaku.Name = "numSaitekikaKankaku"
        Me.numSaitekikaKankaku.Size = New System.Drawing.Size(42, 19)
        Me.numSaitekikaKankaku.TabIndex = 1
        Me.numSaitekikaKankaku.Value = New Decimal(New Integer() {120, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(55, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "分間隔"
        '
        'gpbRenzoku
        '
        Me.gpbRenzoku.Controls.Add(Me.chkRenzokuSaitekika)
        Me.gpbRenzoku.Controls.Add(Me.Label1)
        Me.gpbRenzoku.Controls.Add(Me.numSaitekikaKankaku)
        Me.gpbRenzoku.Enabled = False
        Me.gpbRenzoku.Location = New System.Drawing.Point(881, -2)
        Me.gpbRenzoku.Name = "gpbRenzoku"
        Me.gpbRenzoku.Size = New System.Drawing.Size(119, 57)
        Me.gpbRenzoku.TabIndex = 7
        Me.gpbRenzoku.TabStop = False
        '
        'lblProcess
        '
        Me.lblProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProcess.Location = New System.Drawing.Point(677, 681)
        Me.lblProcess.Name = "lblProcess"
        Me.lblProcess.Size = New System.Drawing.Size(201, 15)
        Me.lblProcess.TabIndex = 42
        Me.lblProcess.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'btnAllDelite
        '
        Me.btnAllDelite.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAllDelite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAllDelite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAllDelite.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAllDelite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAllDelite.Location = New System.Drawing.Point(540, 6)
        Me.btnAllDelite.Name = "btnAllDelite"
        Me.btnAllDelite.Size = New System.Drawing.Size(101, 24)
        Me.btnAllDelite.TabIndex = 5
        Me.btnAllDelite.Text = "一括削除"
        Me.ToolTip1.SetToolTip(Me.btnAllDelite, "削除にチェックの入った商品を一括で削除します。")
        Me.btnAllDelite.UseVisualStyleBackColor = False
        '
        'chkkasaijo
        '
        Me.chkkasaijo.Location = New System.Drawing.Point(10, 36)
        Me.chkkasaijo.Name = "chkkasaijo"
        Me.chkkasaijo.Size = New System.Drawing.Size(203, 21)
        Me.chkkasaijo.TabIndex = 8
        Me.chkkasaijo.Text = "「価最除」は結果一覧に表示しない"
        '
        'btnLimit
        '
        Me.btnLimit.BackColor = System.Drawing.SystemColors.Info
        Me.btnLimit.Location = New System.Drawing.Point(219, 33)
        Me.btnLimit.Name = "btnLimit"
        Me.btnLimit.Size = New System.Drawing.Size(101, 24)
        Me.btnLimit.TabIndex = 9
        Me.btnLimit.Text = "絞り込み"
        Me.ToolTip1.SetToolTip(Me.btnLimit, "「絞り込み」を行わなくても「価格最適化」は可能です。")
        Me.btnLimit.UseVisualStyleBackColor = False
        '
        'btnNoLimit
        '
        Me.btnNoLimit.BackColor = System.Drawing.SystemColors.Info
        Me.btnNoLimit.Location = New System.Drawing.Point(326, 33)
        Me.btnNoLimit.Name = "btnNoLimit"
        Me.btnNoLimit.Size = New System.Drawing.Size(101, 24)
        Me.btnNoLimit.TabIndex = 10
        Me.btnNoLimit.Text = "絞り込み解除"
        Me.ToolTip1.SetToolTip(Me.btnNoLimit, "「絞り込み」を解除し全在庫一覧を表示します。")
        Me.btnNoLimit.UseVisualStyleBackColor = False
        '
        'btnSetKaSaiJo
        '
        Me.btnSetKaSaiJo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSetKaSaiJo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSetKaSaiJo.Location = New System.Drawing.Point(429, 33)
        Me.btnSetKaSaiJo.Name = "btnSetKaSaiJo"
        Me.btnSetKaSaiJo.Size = New System.Drawing.Size(105, 24)
        Me.btnSetKaSaiJo.TabIndex = 11
        Me.btnSetKaSaiJo.Text = "一括[価最除]設定"
        Me.ToolTip1.SetToolTip(Me.btnSetKaSaiJo, "「絞り込み」を行った状態で、一括に「価最除」にチェックを入れます。")
        Me.btnSetKaSaiJo.UseVisualStyleBackColor = False
        '
        'btnClearKaSaiJo
        '
        Me.btnClearKaSaiJo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnClearKaSaiJo.Location = New System.Drawing.Point(536, 33)
        Me.btnClearKaSaiJo.Name = "btnClearKaSaiJo"
        Me.btnClearKaSaiJo.Size = New System.Drawing.Size(105, 24)
        Me.btnClearKaSaiJo.TabIndex = 12
        Me.btnClearKaSaiJo.Text = "一括[価最除]解除"
        Me.ToolTip1.SetToolTip(Me.btnClearKaSaiJo, "「絞り込み」を行った状態で、一括に「価最除」のチェックを外します。")
        Me.btnClearKaSaiJo.UseVisualStyleBackColor = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 670)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 43
        Me.Button1.Text = "アップロード"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'chkDivision
        '
        Me.chkDivision.AutoSize = True
        Me.chkDivision.Location = New System.Drawing.Point(912, 75)
        Me.chkDivision.Name = "chkDivision"
        Me.chkDivision.Size = New System.Drawing.Size(84, 16)
        Me.chkDivision.TabIndex = 44
        Me.chkDivision.Text = "1000件分割"
        Me.chkDivision.UseVisualStyleBackColor = True
        Me.chkDivision.Visible = False
        '
        'chkSuccessively
        '
        Me.chkSuccessively.AutoSize = True
        Me.chkSuccessively.Enabled = False
        Me.chkSuccessively.Location = New System.Drawing.Point(781, 36)
        Me.chkSuccessively.Name = "chkSuccessively"
        Me.chkSuccessively.Size = New System.Drawing.Size(101, 16)
        Me.chkSuccessively.TabIndex = 45
        Me.chkSuccessively.Text = "逐次アップロード"
        Me.chkSuccessively.UseVisualStyleBackColor = True
        '
        'chkFastDB
        '
        Me.chkFastDB.AutoSize = True
        Me.chkFastDB.Location = New System.Drawing.Point(781, 75)
        Me.chkFastDB.Name = "chkFastDB"
        Me.chkFastDB.Size = New System.Drawing.Size(92, 16)
        Me.chkFastDB.TabIndex = 46
        Me.chkFastDB.Text = "高速書き込み"
        Me.chkFastDB.UseVisualStyleBackColor = True
        Me.chkFastDB.Visible = False
        '
        'rdoFontSmall
        '
        Me.rdoFontSmall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoFontSmall.AutoSize = True
        Me.rdoFontSmall.Location = New System.Drawing.Point(102, 3)
        Me.rdoFontSmall.Name = "rdoFontSmall"
        Me.rdoFontSmall.Size = New System.Drawing.Size(88, 16)
        Me.rdoFontSmall.TabIndex = 51
        Me.rdoFontSmall.Text = "文字サイズ小"
        Me.rdoFontSmall.UseVisualStyleBackColor = True
        '
        'rdoFontLarge
        '
        Me.rdoFontLarge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoFontLarge.AutoSize = True
        Me.rdoFontLarge.Checked = True
        Me.rdoFontLarge.Location = New System.Drawing.Point(11, 3)
        Me.rdoFontLarge.Name = "rdoFontLarge"
        Me.rdoFontLarge.Size = New System.Drawing.Size(88, 16)
        Me.rdoFontLarge.TabIndex = 49
        Me.rdoFontLarge.TabStop = True
        Me.rdoFontLarge.Text = "文字サイズ大"
        Me.rdoFontLarge.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.rdoFontSmall)
        Me.Panel1.Controls.Add(Me.rdoFontLarge)
        Me.Panel1.Location = New System.Drawing.Point(655, 659)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(193, 20)
        Me.Panel1.TabIndex = 51
        '
        'chkFbaUpdate
        '
        Me.chkFbaUpdate.Location = New System.Drawing.Point(808, 7)
        Me.chkFbaUpdate.Name = "chkFbaUpdate"
        Me.chkFbaUpdate.Size = New System.Drawing.Size(72, 24)
        Me.chkFbaUpdate.TabIndex = 53
        Me.chkFbaUpdate.Text = "FBA更新"
        '
        'frmPriceChgMWS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(1012, 700)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.chkFbaUpdate)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkFastDB)
        Me.Controls.Add(Me.chkSuccessively)
        Me.Controls.Add(Me.chkDivision)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnClearKaSaiJo)
        Me.Controls.Add(Me.btnSetKaSaiJo)
        Me.Controls.Add(Me.btnNoLimit)
        Me.Controls.Add(Me.btnLimit)
        Me.Controls.Add(Me.chkkasaijo)
        Me.Controls.Add(Me.btnAllDelite)
        Me.Controls.Add(Me.gpbRenzoku)
        Me.Controls.Add(Me.chkAutoShutDown)
        Me.Controls.Add(Me.btnSymerenRegiste)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnCansel)
        Me.Controls.Add(Me.btnExcell)
        Me.Controls.Add(Me.chkAutoUpload)
        Me.Controls.Add(Me.btnUpLoad)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lblProcess)
        Me.Controls.Add(Me.lblInfo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPriceChgMWS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "価格最適化"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSaitekikaKankaku, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbRenzoku.ResumeLayout(False)
        Me.gpbRenzoku.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Despite its name, this runs on each mouse click in the grid and acts on whichever cell is
    ''' current at that moment.
    ''' </summary>
    Private Sub CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.MouseClick
        Try
            ContextMenu1.MenuItems.AddRange( _
          New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3, Me.MenuItem5, Me.MenuItem6})
            Dim crPos As DataGridCell = DataGrid1.CurrentCell
            ' Column 18 is the delete column. Clicking it on an FBA item only shows a notice, and
            ' any error here, such as a grid with no data source yet, is ignored.
            If crPos.ColumnNumber = 18 Then
                ' Column 0 of each row holds the Goods object itself.
                Dim gd As Goods = CType(CType(DataGrid1.DataSource, DataView)(DataGrid1.CurrentRowIndex).Item(0), Goods)
                If gd.isFBA Then
                    DataGrid1.ReadOnly = True
                    MsgBox("FBA商品は削除できません", MsgBoxStyle.Information, "確認メッセージ")
                End If
            End If
        Catch ex As Exception
        Finally
            ' This always runs, so the grid is read-only only while the notice is open.
            DataGrid1.ReadOnly = False
        End Try


    End Sub

    ''' <summary>
    ''' Popup fires just before the menu opens, so the row label in MenuItem6 follows the current
    ''' row each time the menu is shown.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Row indexes start at 0, so row index 0 shows as "1行目".
        MenuItem6.Text = (DataGrid1.CurrentRowIndex + 1).ToString & "行目"
        ContextMenu1.MenuItems.AddRange( _
            New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3, Me.MenuItem5, Me.MenuItem6})


    End Sub

    ''' <summary>
    ''' InitializeComponent has to run before any control is used; MainFrm is stored here so the
    ''' Closed handler can reach the main form later.
    ''' </summary>
    Public Sub New(ByVal _Mainfrm As frmMain)
        MyBase.New()


        'フォームデザイナでコンポーネント生成後に、初期化処理を追加
        InitializeComponent()

        '親フォームの設定
        MainFrm = _Mainfrm
    End Sub
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnQuit.Click
        ' Closing raises Me.Closed, so the cleanup in frmPriceChg_Closed below runs for this
        ' button too.
        Me.Close()                                          'フォームクローズ
    End Sub
    Private Sub frmPriceChg_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Done = True
        ' Done is set first so the worker loop can see it before the thread is aborted.
        If Not IsNothing(t) AndAlso t.IsAlive Then
            ' Thread.Abort raises a ThreadAbortException inside t; the IsAlive check skips a
            ' thread that has already finished or was never started.
            t.Abort()
        End If
        ' Both timers are stopped so neither one fires after the form has closed.
        SaitekikaTimer.Enabled = False
        RemoteTimer.Enabled = False

        ' This drops the main form's reference to this closed instance. MainFrm comes only from
        ' the constructor, so a Nothing passed there would make this line throw on close.
        MainFrm.PriceChgFrm = Nothing
    End Sub
End Class
End Namespace
