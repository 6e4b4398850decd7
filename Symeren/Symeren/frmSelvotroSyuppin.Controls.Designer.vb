Namespace Symeren
Partial Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form


    Friend WithEvents dgvInputData As System.Windows.Forms.DataGridView
    Friend WithEvents tabComment As System.Windows.Forms.TabControl
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents btnTuika As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSyousaiSettei As System.Windows.Forms.Button
    Friend WithEvents btnF5 As System.Windows.Forms.Button
    Friend WithEvents txtF5 As System.Windows.Forms.TextBox
    Friend WithEvents btnF4 As System.Windows.Forms.Button
    Friend WithEvents txtF4 As System.Windows.Forms.TextBox
    Friend WithEvents btnF3 As System.Windows.Forms.Button
    Friend WithEvents txtF3 As System.Windows.Forms.TextBox
    Friend WithEvents btnF2 As System.Windows.Forms.Button
    Friend WithEvents txtF2 As System.Windows.Forms.TextBox
    Friend WithEvents btnF1 As System.Windows.Forms.Button
    Friend WithEvents txtF1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtKakaku As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbConditionAmazon As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbKaigaiHassou As System.Windows.Forms.ComboBox
    Friend WithEvents numSuryo As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHaisou As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbSaitekika As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSiire As System.Windows.Forms.ComboBox
    Friend WithEvents cmbHaisou As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtSKU As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnHozon As System.Windows.Forms.Button
    Friend WithEvents btnSakujo As System.Windows.Forms.Button
    Friend WithEvents btnDataGet As System.Windows.Forms.Button
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AmazonカタログページToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Amazon出品者ページToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 一番前にToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 一つ前にToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 一つ後ろにToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 一番後ろにToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 詳細ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuatetiaMenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ツールToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
