Imports Symeren.CoreComponent
Imports System.IO.Compression
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Data.SqlClient
Imports VBReport
Imports VBReport.Report
Imports VBReport.Section
Imports VBReport.BandField
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Web


Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnStockManage = New System.Windows.Forms.Button()
        Me.btnChangPrice = New System.Windows.Forms.Button()
        Me.btnExhibitEntry = New System.Windows.Forms.Button()
        Me.btnEnvironment = New System.Windows.Forms.Button()
        Me.btnOrderProc = New System.Windows.Forms.Button()
        Me.imgStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.lstMessage = New System.Windows.Forms.ListBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.リンクToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AmazonToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AmazonToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AucfunToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ツールToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.データ取り込みToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.差分データ取り込みToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.月次レポートToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.アップロード状況ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.商品データ全出力ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.バックアップToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.リストアToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.疾風からの取り込みToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.せど楽サーバーにデータベースアップロードToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.エクセルファイルからの更新ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupPriceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.出品制限ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.マニュアルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.インストールマニュアルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.バージョン情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.エラーログToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.お問い合わせToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtSymerenTusin = New System.Windows.Forms.RichTextBox()
        Me.btnQuatetiaSyuppin = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.動画説明を見るにはココをクリックToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.wbrAmazonReport = New System.Windows.Forms.WebBrowser()
        Me.lblRammes = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LogBrowser = New System.Windows.Forms.WebBrowser()
        Me.lblVerUp = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnStockManage
        '
        Me.btnStockManage.BackColor = System.Drawing.Color.Gainsboro
        Me.btnStockManage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStockManage.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStockManage.ForeColor = System.Drawing.Color.Black
        Me.btnStockManage.Location = New System.Drawing.Point(642, 196)
        Me.btnStockManage.Name = "btnStockManage"
        Me.btnStockManage.Size = New System.Drawing.Size(120, 50)
        Me.btnStockManage.TabIndex = 5
        Me.btnStockManage.Text = "商品検索"
        Me.btnStockManage.UseVisualStyleBackColor = False
        '
        'btnChangPrice
        '
        Me.btnChangPrice.BackColor = System.Drawing.Color.Gainsboro
        Me.btnChangPrice.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnChangPrice.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnChangPrice.ForeColor = System.Drawing.Color.Black
        Me.btnChangPrice.Location = New System.Drawing.Point(506, 132)
        Me.btnChangPrice.Name = "btnChangPrice"
        Me.btnChangPrice.Size = New System.Drawing.Size(120, 50)
        Me.btnChangPrice.TabIndex = 1
        Me.btnChangPrice.Text = "価格最適化"
        Me.btnChangPrice.UseVisualStyleBackColor = False
        '
        'btnExhibitEntry
        '
        Me.btnExhibitEntry.BackColor = System.Drawing.Color.Gainsboro
        Me.btnExhibitEntry.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExhibitEntry.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExhibitEntry.ForeColor = System.Drawing.Color.Black
        Me.btnExhibitEntry.Location = New System.Drawing.Point(370, 196)
        Me.btnExhibitEntry.Name = "btnExhibitEntry"
        Me.btnExhibitEntry.Size = New System.Drawing.Size(120, 50)
        Me.btnExhibitEntry.TabIndex = 3
        Me.btnExhibitEntry.Text = "通常出品"
        Me.btnExhibitEntry.UseVisualStyleBackColor = False
        '
        'btnEnvironment
        '
        Me.btnEnvironment.BackColor = System.Drawing.Color.Gainsboro
        Me.btnEnvironment.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEnvironment.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnvironment.ForeColor = System.Drawing.Color.Black
        Me.btnEnvironment.Location = New System.Drawing.Point(642, 132)
        Me.btnEnvironment.Name = "btnEnvironment"
        Me.btnEnvironment.Size = New System.Drawing.Size(120, 50)
        Me.btnEnvironment.TabIndex = 2
        Me.btnEnvironment.Text = "情報設定"
        Me.btnEnvironment.UseVisualStyleBackColor = False
        '
        'btnOrderProc
        '
        Me.btnOrderProc.BackColor = System.Drawing.Color.Gainsboro
        Me.btnOrderProc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOrderProc.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOrderProc.ForeColor = System.Drawing.Color.Black
        Me.btnOrderProc.Location = New System.Drawing.Point(370, 132)
        Me.btnOrderProc.Name = "btnOrderProc"
        Me.btnOrderProc.Size = New System.Drawing.Size(120, 50)
        Me.btnOrderProc.TabIndex = 0
        Me.btnOrderProc.Text = "注文管理"
        Me.btnOrderProc.UseVisualStyleBackColor = False
        '
        'imgStatus
        '
        Me.imgStatus.ImageStream = CType(resources.GetObject("imgStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgStatus.TransparentColor = System.Drawing.Color.Transparent
        Me.imgStatus.Images.SetKeyName(0, "")
        Me.imgStatus.Images.SetKeyName(1, "")
        Me.imgStatus.Images.SetKeyName(2, "")
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(674, 518)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(110, 41)
        Me.btnQuit.TabIndex = 32
        Me.btnQuit.Text = "終　了"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'lstMessage
        '
        Me.lstMessage.BackColor = System.Drawing.Color.White
        Me.lstMessage.FormattingEnabled = True
        Me.lstMessage.HorizontalScrollbar = True
        Me.lstMessage.ItemHeight = 12
        Me.lstMessage.Location = New System.Drawing.Point(0, 133)
        Me.lstMessage.Name = "lstMessage"
        Me.lstMessage.ScrollAlwaysVisible = True
        Me.lstMessage.Size = New System.Drawing.Size(357, 148)
        Me.lstMessage.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.lstMessage, "せど楽の操作履歴が表示されます。")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.リンクToolStripMenuItem, Me.ツールToolStripMenuItem, Me.ヘルプToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(794, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'リンクToolStripMenuItem
        '
        Me.リンクToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AmazonToolStripMenuItem, Me.AmazonToolStripMenuItem1, Me.AucfunToolStripMenuItem})
        Me.リンクToolStripMenuItem.Name = "リンクToolStripMenuItem"
        Me.リンクToolStripMenuItem.Size = New System.Drawing.Size(45, 20)
        Me.リンクToolStripMenuItem.Text = "リンク"
        '
        'AmazonToolStripMenuItem
        '
        Me.AmazonToolStripMenuItem.Name = "AmazonToolStripMenuItem"
        Me.AmazonToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.AmazonToolStripMenuItem.Text = "出品用アカウント"
        '
        'AmazonToolStripMenuItem1
        '
        Me.AmazonToolStripMenuItem1.Name = "AmazonToolStripMenuItem1"
        Me.AmazonToolStripMenuItem1.Size = New System.Drawing.Size(154, 22)
        Me.AmazonToolStripMenuItem1.Text = "Amazon"
        '
        'AucfunToolStripMenuItem
        '
        Me.AucfunToolStripMenuItem.Name = "AucfunToolStripMenuItem"
        Me.AucfunToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.AucfunToolStripMenuItem.Text = "Aucfan"
        '
        'ツールToolStripMenuItem
        '
        Me.ツールToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.データ取り込みToolStripMenuItem, Me.差分データ取り込みToolStripMenuItem, Me.月次レポートToolStripMenuItem, Me.アップロード状況ToolStripMenuItem, Me.商品データ全出力ToolStripMenuItem, Me.バックアップToolStripMenuItem, Me.リストアToolStripMenuItem, Me.疾風からの取り込みToolStripMenuItem, Me.せど楽サーバーにデータベースアップロードToolStripMenuItem, Me.エクセルファイルからの更新ToolStripMenuItem, Me.BackupPriceToolStripMenuItem, Me.出品制限ToolStripMenuItem})
        Me.ツールToolStripMenuItem.Name = "ツールToolStripMenuItem"
        Me.ツールToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.ツールToolStripMenuItem.Text = "ツール"
        '
        'データ取り込みToolStripMenuItem
        '
        Me.データ取り込みToolStripMenuItem.Name = "データ取り込みToolStripMenuItem"
        Me.データ取り込みToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.データ取り込みToolStripMenuItem.Text = "データ取り込み"
        '
        '差分データ取り込みToolStripMenuItem
        '
        Me.差分データ取り込みToolStripMenuItem.Name = "差分データ取り込みToolStripMenuItem"
        Me.差分データ取り込みToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.差分データ取り込みToolStripMenuItem.Text = "差分データ取り込み"
        '
        '月次レポートToolStripMenuItem
        '
        Me.月次レポートToolStripMenuItem.Name = "月次レポートToolStripMenuItem"
        Me.月次レポートToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.月次レポートToolStripMenuItem.Text = "月次レポート"
        '
        'アップロード状況ToolStripMenuItem
        '
        Me.アップロード状況ToolStripMenuItem.Name = "アップロード状況ToolStripMenuItem"
        Me.アップロード状況ToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.アップロード状況ToolStripMenuItem.Text = "アップロード確認"
        '
        '商品データ全出力ToolStripMenuItem
        '
        Me.商品データ全出力ToolStripMenuItem.Name = "商品データ全出力ToolStripMenuItem"
        Me.商品データ全出力ToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.商品データ全出力ToolStripMenuItem.Text = "全商品データ出力"
        '
        'バックアップToolStripMenuItem
        '
        Me.バックアップToolStripMenuItem.Name = "バックアップToolStripMenuItem"
        Me.バックアップToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.バックアップToolStripMenuItem.Text = "バックアップ"
        '
        'リストアToolStripMenuItem
        '
        Me.リストアToolStripMenuItem.Name = "リストアToolStripMenuItem"
        Me.リストアToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.リストアToolStripMenuItem.Text = "リストア"
        '
        '疾風からの取り込みToolStripMenuItem
        '
        Me.疾風からの取り込みToolStripMenuItem.Name = "疾風からの取り込みToolStripMenuItem"
        Me.疾風からの取り込みToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.疾風からの取り込みToolStripMenuItem.Text = "疾風からの取り込み"
        '
        'せど楽サーバーにデータベースアップロードToolStripMenuItem
        '
        Me.せど楽サーバーにデータベースアップロードToolStripMenuItem.Name = "せど楽サーバーにデータベースアップロードToolStripMenuItem"
        Me.せど楽サーバーにデータベースアップロードToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.せど楽サーバーにデータベースアップロードToolStripMenuItem.Text = "せど楽サーバーにデータベースアップロード"
        '
        'エクセルファイルからの更新ToolStripMenuItem
        '
        Me.エクセルファイルからの更新ToolStripMenuItem.Name = "エクセルファイルからの更新ToolStripMenuItem"
        Me.エクセルファイルからの更新ToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.エクセルファイルからの更新ToolStripMenuItem.Text = "エクセルファイルからの更新"
        '
        'BackupPriceToolStripMenuItem
        '
        Me.BackupPriceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5})
        Me.BackupPriceToolStripMenuItem.Name = "BackupPriceToolStripMenuItem"
        Me.BackupPriceToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.BackupPriceToolStripMenuItem.Text = "バックアップファイルの価格に戻す"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(83, 22)
        Me.ToolStripMenuItem1.Text = "1:"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(83, 22)
        Me.ToolStripMenuItem2.Text = "2:"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(83, 22)
        Me.ToolStripMenuItem3.Text = "3:"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(83, 22)
        Me.ToolStripMenuItem4.Text = "4:"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(83, 22)
        Me.ToolStripMenuItem5.Text = "5:"
        '
        '出品制限ToolStripMenuItem
        '
        Me.出品制限ToolStripMenuItem.Name = "出品制限ToolStripMenuItem"
        Me.出品制限ToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.出品制限ToolStripMenuItem.Text = "出品制限"
        '
        'ヘルプToolStripMenuItem
        '
        Me.ヘルプToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.マニュアルToolStripMenuItem, Me.インストールマニュアルToolStripMenuItem, Me.ToolStripSeparator3, Me.バージョン情報ToolStripMenuItem, Me.ToolStripSeparator1, Me.エラーログToolStripMenuItem, Me.お問い合わせToolStripMenuItem})
        Me.ヘルプToolStripMenuItem.Name = "ヘルプToolStripMenuItem"
        Me.ヘルプToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ヘルプToolStripMenuItem.Text = "ヘルプ"
        '
        'マニュアルToolStripMenuItem
        '
        Me.マニュアルToolStripMenuItem.Name = "マニュアルToolStripMenuItem"
        Me.マニュアルToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.マニュアルToolStripMenuItem.Text = "操作マニュアル"
        '
        'インストールマニュアルToolStripMenuItem
        '
        Me.インストールマニュアルToolStripMenuItem.Name = "インストールマニュアルToolStripMenuItem"
        Me.インストールマニュアルToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.インストールマニュアルToolStripMenuItem.Text = "インストールマニュアル"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(169, 6)
        '
        'バージョン情報ToolStripMenuItem
        '
        Me.バージョン情報ToolStripMenuItem.Name = "バージョン情報ToolStripMenuItem"
        Me.バージョン情報ToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.バージョン情報ToolStripMenuItem.Text = "バージョン情報"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(169, 6)
        '
        'エラーログToolStripMenuItem
        '
        Me.エラーログToolStripMenuItem.Name = "エラーログToolStripMenuItem"
        Me.エラーログToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.エラーログToolStripMenuItem.Text = "エラーログ"
        '
        'お問い合わせToolStripMenuItem
        '
        Me.お問い合わせToolStripMenuItem.Name = "お問い合わせToolStripMenuItem"
        Me.お問い合わせToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.お問い合わせToolStripMenuItem.Text = "お問い合わせ"
        '
        'txtSymerenTusin
        '
        Me.txtSymerenTusin.BackColor = System.Drawing.Color.White
        Me.txtSymerenTusin.Location = New System.Drawing.Point(0, 285)
        Me.txtSymerenTusin.Name = "txtSymerenTusin"
        Me.txtSymerenTusin.ReadOnly = True
        Me.txtSymerenTusin.Size = New System.Drawing.Size(357, 275)
        Me.txtSymerenTusin.TabIndex = 8
        Me.txtSymerenTusin.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtSymerenTusin, "せど楽通信のタイトル一覧を表示しています。リンクを押すとページが表示されます。")
        Me.txtSymerenTusin.WordWrap = False
        '
        'btnQuatetiaSyuppin
        '
        Me.btnQuatetiaSyuppin.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuatetiaSyuppin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuatetiaSyuppin.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuatetiaSyuppin.ForeColor = System.Drawing.Color.Black
        Me.btnQuatetiaSyuppin.Location = New System.Drawing.Point(506, 196)
        Me.btnQuatetiaSyuppin.Name = "btnQuatetiaSyuppin"
        Me.btnQuatetiaSyuppin.Size = New System.Drawing.Size(120, 50)
        Me.btnQuatetiaSyuppin.TabIndex = 4
        Me.btnQuatetiaSyuppin.Text = "疾風出品"
        Me.btnQuatetiaSyuppin.UseVisualStyleBackColor = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.動画説明を見るにはココをクリックToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(239, 26)
        '
        '動画説明を見るにはココをクリックToolStripMenuItem
        '
        Me.動画説明を見るにはココをクリックToolStripMenuItem.Name = "動画説明を見るにはココをクリックToolStripMenuItem"
        Me.動画説明を見るにはココをクリックToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.動画説明を見るにはココをクリックToolStripMenuItem.Text = "動画説明を見るには、ココをクリック"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(0, 30)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(790, 97)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 59
        Me.PictureBox1.TabStop = False
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.Color.Gainsboro
        Me.btnUpdate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUpdate.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpdate.ForeColor = System.Drawing.Color.Black
        Me.btnUpdate.Location = New System.Drawing.Point(294, 290)
        Me.btnUpdate.Name = "btnUpdate"
        ' Mono lays a button's text out 4 pixels in from each edge and leaves out a line that does not
        ' fit whole: the 12 pixels left in this 20-pixel button are a pixel short, so one more is
        ' given above and below.
        Me.btnUpdate.Padding = New System.Windows.Forms.Padding(0, -1, 0, -1)
        Me.btnUpdate.Size = New System.Drawing.Size(40, 20)
        Me.btnUpdate.TabIndex = 9
        Me.btnUpdate.Text = "更新"
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'wbrAmazonReport
        '
        Me.wbrAmazonReport.Location = New System.Drawing.Point(370, 263)
        Me.wbrAmazonReport.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbrAmazonReport.Name = "wbrAmazonReport"
        Me.wbrAmazonReport.Size = New System.Drawing.Size(412, 249)
        Me.wbrAmazonReport.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.wbrAmazonReport, "アマゾンの障害情報を表示しています。")
        Me.wbrAmazonReport.Url = New System.Uri("", System.UriKind.Relative)
        '
        'lblRammes
        '
        Me.lblRammes.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lblRammes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRammes.Location = New System.Drawing.Point(2, 200)
        Me.lblRammes.Name = "lblRammes"
        Me.lblRammes.Size = New System.Drawing.Size(355, 82)
        Me.lblRammes.TabIndex = 66
        Me.lblRammes.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'LogBrowser
        '
        Me.LogBrowser.Location = New System.Drawing.Point(555, 529)
        Me.LogBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.LogBrowser.Name = "LogBrowser"
        Me.LogBrowser.ScriptErrorsSuppressed = True
        Me.LogBrowser.Size = New System.Drawing.Size(41, 24)
        Me.LogBrowser.TabIndex = 70
        Me.LogBrowser.Visible = False
        '
        'lblVerUp
        '
        Me.lblVerUp.BackColor = System.Drawing.Color.PapayaWhip
        Me.lblVerUp.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblVerUp.ForeColor = System.Drawing.Color.Red
        Me.lblVerUp.Location = New System.Drawing.Point(0, 30)
        Me.lblVerUp.Name = "lblVerUp"
        Me.lblVerUp.Size = New System.Drawing.Size(790, 97)
        Me.lblVerUp.TabIndex = 69
        Me.lblVerUp.Text = "バージョンアップの準備ができました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "せど楽を再起動" &
                    "してバージョンアップしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　　バージョンアップの内容確認は" &
                    "、ここをクリック。"
        Me.lblVerUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblVerUp.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(794, 572)
        Me.Controls.Add(Me.LogBrowser)
        Me.Controls.Add(Me.wbrAmazonReport)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnQuatetiaSyuppin)
        Me.Controls.Add(Me.txtSymerenTusin)
        Me.Controls.Add(Me.btnOrderProc)
        Me.Controls.Add(Me.lblVerUp)
        Me.Controls.Add(Me.btnStockManage)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnEnvironment)
        Me.Controls.Add(Me.btnChangPrice)
        Me.Controls.Add(Me.btnExhibitEntry)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lstMessage)
        Me.Controls.Add(Me.lblRammes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "せど楽"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


#Region "通信イベント"
    '外部のフォームにイベント発生させる


    ''' <summary>
    ''' データ受信時発生するイベント
    ''' </summary>
    ''' <param name="Message">受信したデータ</param>
    ''' <remarks></remarks>
    Public Sub RecieveMessage(ByVal Message As String)
        ' The arrival time is taken once on entry, so the shown time is when the message came in,
        ' not when the UI thread got to display it.
        Dim KickDateTime As DateTime
        Dim TargetMessage As String
        KickDateTime = Now

        ' Keep the text before the time is prefixed, so the operation log gets the raw message,
        ' including "S:" ones that are never shown.
        TargetMessage = Message

        Try
            '「S:」で始まる文字列は表示しない。
            If Not Message.StartsWith("S:") Then
                ' Chr(9) is a tab, so each list line reads as the long time string, a tab, then
                ' the message text.
                Message = KickDateTime.ToLongTimeString + Chr(9) + Message
                '別のスレッドからのメッセージを表示する為のコード
                If Me.lstMessage.InvokeRequired Then
                    Dim d As New SetTextCallback(AddressOf Me.SetText)
                    ' Invoke blocks the calling worker thread until SetText has run on the UI
                    ' thread, so messages from one thread appear in call order.
                    Me.Invoke(d, New Object() {Message})
                Else
                    SetText(Message)
                End If
            End If

            ' This runs after the display step, on the caller's own thread rather than the UI
            ' thread.
            Call OperationLog(TargetMessage)
        Catch ex As Exception
            ' A Nothing message fails at StartsWith and ends here, so it is neither shown nor
            ' logged.
            ErrorHandler.ProcessError(ex, String.Empty, System.Reflection.MethodBase.GetCurrentMethod.Name + " エラー発生")
        End Try
    End Sub

#End Region

#Region "時間が来た段階で実行されるタイマー"
    ''' <summary>
    ''' Elapsed is raised on a thread-pool thread unless SynchronizingObject is set, so handlers
    ''' touching controls need the Invoke route above.
    ''' </summary>
    Public WithEvents TenMinuteTimer As System.Timers.Timer
#End Region


End Class
End Namespace
