Namespace Symeren
Partial Class frmJutyu
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnOrderConfNext As System.Windows.Forms.Button
    Friend WithEvents btnOrderConfDelete As System.Windows.Forms.Button
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnBatchSend As System.Windows.Forms.Button
    Friend WithEvents btnAddressLetterPrint As System.Windows.Forms.Button

    Friend WithEvents btnShippingMailNoAction As System.Windows.Forms.Button
    Friend WithEvents btnShippingMailSend As System.Windows.Forms.Button
    Friend WithEvents btnDeliveryAttentionBatchSend As System.Windows.Forms.Button

    Friend WithEvents btnShipmentPrint As System.Windows.Forms.Button
    Friend WithEvents lblShipmentNo As System.Windows.Forms.Label
    Friend WithEvents txtShipmentNo As System.Windows.Forms.TextBox
    Friend WithEvents cmbShippmentCompany As System.Windows.Forms.ComboBox
    Friend WithEvents txtRecMail As System.Windows.Forms.TextBox
    Friend WithEvents txtOrderSheetPrint As System.Windows.Forms.TextBox
    Friend WithEvents txtOrderConfirm As System.Windows.Forms.TextBox
    Friend WithEvents txtAddressLetter As System.Windows.Forms.TextBox
    Friend WithEvents txtDeliveryAttention As System.Windows.Forms.TextBox
    Friend WithEvents btnNotDelivery As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnRecieve As System.Windows.Forms.Button
    Friend WithEvents btnDeliveryAttentionPrev As System.Windows.Forms.Button
    Friend WithEvents btnDeliveryAttentionNext As System.Windows.Forms.Button
    Friend WithEvents btnReserve As System.Windows.Forms.Button
    Friend WithEvents rdbRabel82 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRabel81 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRabel83 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRabel84 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRabel85 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRabel86 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRabel87 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRabel88 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelSheet8 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1212 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1210 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton128 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton126 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton124 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton122 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1211 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton129 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton127 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton125 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton123 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton121 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbFirst As System.Windows.Forms.RadioButton
    Friend WithEvents rdbLast As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstOrder As System.Windows.Forms.ListBox
    Friend WithEvents lstOrderSheet As System.Windows.Forms.ListBox
    Friend WithEvents lstConfirm As System.Windows.Forms.ListBox
    Friend WithEvents lstShippingMail As System.Windows.Forms.ListBox
    Friend WithEvents btnReLabel As Button
    Friend WithEvents btnReOrderSheet As Button
    Friend WithEvents btnGetAllMail As Button
End Class
End Namespace
