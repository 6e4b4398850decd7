Namespace Symeren
Partial Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで必要です。"
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents ckbDeliveryAuto As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOnlyOnePrice As System.Windows.Forms.ComboBox
    Friend WithEvents rdb12Sheet As System.Windows.Forms.RadioButton
    Friend WithEvents ckbSecandPriceChk As System.Windows.Forms.CheckBox
    Friend WithEvents ckbIgnoreBeginne As System.Windows.Forms.CheckBox
    Friend WithEvents txtUsedNew As System.Windows.Forms.TextBox
    Friend WithEvents txtUsedVeryGood As System.Windows.Forms.TextBox
    Friend WithEvents txtUsedGood As System.Windows.Forms.TextBox
    Friend WithEvents txtReSell As System.Windows.Forms.TextBox
    Friend WithEvents txtCollectFunny As System.Windows.Forms.TextBox
    Friend WithEvents txtCollectGood As System.Windows.Forms.TextBox
    Friend WithEvents txtCollectVeryGood As System.Windows.Forms.TextBox
    Friend WithEvents txtCollectNew As System.Windows.Forms.TextBox
    Friend WithEvents txtNew As System.Windows.Forms.TextBox
    Friend WithEvents txtUsedFunny As System.Windows.Forms.TextBox
    Friend WithEvents rdbMatchCondition As System.Windows.Forms.RadioButton
    Friend WithEvents rdbMatchVeryGood As System.Windows.Forms.RadioButton
    Friend WithEvents rdbMatchGood As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSeparatePrint As System.Windows.Forms.RadioButton
    Friend WithEvents rdbOneSheetPrint As System.Windows.Forms.RadioButton
    Friend WithEvents grpSheetSu As System.Windows.Forms.GroupBox
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents lblCondition As System.Windows.Forms.Label
    Friend WithEvents lblLowPrince As System.Windows.Forms.Label
    Friend WithEvents txtLowPrince As System.Windows.Forms.TextBox
    Friend WithEvents txtLimitRate As System.Windows.Forms.TextBox
    Friend WithEvents lblLimitRate02 As System.Windows.Forms.Label
    Friend WithEvents ckbLimitRate As System.Windows.Forms.CheckBox
    Friend WithEvents TabNohin As System.Windows.Forms.TabControl
    Friend WithEvents tabNohinshoAisatu As System.Windows.Forms.TabPage
    Friend WithEvents tabNohinshoShomei As System.Windows.Forms.TabPage
    Friend WithEvents tabRyosyusyo As System.Windows.Forms.TabPage
    Friend WithEvents txtOrderSheetAgree As System.Windows.Forms.TextBox
    Friend WithEvents txtOrderSheetSig As System.Windows.Forms.TextBox
    Friend WithEvents txtRyosyusyo As System.Windows.Forms.TextBox
    Friend WithEvents chkRyosyusyo As System.Windows.Forms.CheckBox
    Friend WithEvents tabNohinsho As System.Windows.Forms.TabPage
    Friend WithEvents txtNohinsho As System.Windows.Forms.TextBox
    Friend WithEvents grbAMPLogon As System.Windows.Forms.GroupBox
    Friend WithEvents txtSellerID As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbAutoSend As System.Windows.Forms.ComboBox
    Friend WithEvents ckbAutoSet As System.Windows.Forms.CheckBox
    Friend WithEvents btnKSend As Button
#End Region

End Class
End Namespace
