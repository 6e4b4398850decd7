Namespace Symeren
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents Timer As System.Timers.Timer
    Friend WithEvents BackupPriceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents lblVerUp As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents お問い合わせToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 出品制限ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents 差分データ取り込みToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ポイント一括設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents エクセルファイルからの更新ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '必須
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnExhibitEntry As System.Windows.Forms.Button
    Friend WithEvents btnChangPrice As System.Windows.Forms.Button
    Friend WithEvents btnStockManage As System.Windows.Forms.Button
    Friend WithEvents btnEnvironment As System.Windows.Forms.Button
    Friend WithEvents btnOrderProc As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents imgStatus As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents リンクToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmazonToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmazonToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AucfunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents マニュアルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents バージョン情報ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents インストールマニュアルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents エラーログToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstMessage As System.Windows.Forms.ListBox
End Class
End Namespace
