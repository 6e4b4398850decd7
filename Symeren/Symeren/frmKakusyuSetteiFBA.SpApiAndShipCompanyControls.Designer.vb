Namespace Symeren
Partial Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtYuPacket As TextBox
    Friend WithEvents txtOther3 As TextBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Label29 As Label
    Friend WithEvents txtRefreshToken As TextBox
    Friend WithEvents btnSPAPITest As Button
    Friend WithEvents chkSPAPI As CheckBox
    Friend WithEvents cmbShipCompany As ComboBox
    Friend WithEvents rdbYuMailSheet As RadioButton
    Friend WithEvents rdb8Sheet As RadioButton
End Class
End Namespace
