Namespace Symeren
Partial Class frmJutyu
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtMailBody As System.Windows.Forms.RichTextBox
    Friend WithEvents txtShipmentBody As RichTextBox
    Friend WithEvents btnPickingList As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents rdoSKU As RadioButton
    Friend WithEvents rdoDate As RadioButton
    Friend WithEvents btnPayBack As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents TextCopy As ToolStripMenuItem
    Friend WithEvents TextPaste As ToolStripMenuItem
    Friend WithEvents txtOrderConfirmMailBody As RichTextBox
    Friend WithEvents txtOrderSheet As RichTextBox
    Friend WithEvents txtOrderMailTitle As TextBox
    Friend WithEvents txtShippingMailTitle As TextBox
    Friend WithEvents tbpSyukkaTuti As TabPage
    Friend WithEvents btnUpLoad As Button
    Friend WithEvents lstSyukaTuti As ListBox
    Friend WithEvents btnKobetuUpLoad As Button
    Friend WithEvents txtSyukaTuti As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtOrderId As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtOrderItemId As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txtQuantity As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtCarrierName As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtTrackingNumber As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtShipMethod As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtCarrierCode As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents pnlItem As Panel
    Friend WithEvents btnNextItem As Button
    Friend WithEvents btnPrevItem As Button
    Friend WithEvents btnReserveSyukaTuti As Button
    Friend WithEvents lblTitle As Label
    Friend WithEvents btnDelete As Button
    Friend WithEvents dtpShipDate As DateTimePicker
    Friend WithEvents RadioButton101 As RadioButton
    Friend WithEvents RadioButton103 As RadioButton
    Friend WithEvents RadioButton1010 As RadioButton
    Friend WithEvents RadioButton108 As RadioButton
    Friend WithEvents RadioButton106 As RadioButton
    Friend WithEvents RadioButton104 As RadioButton
    Friend WithEvents RadioButton102 As RadioButton
    Friend WithEvents RadioButton109 As RadioButton
    Friend WithEvents RadioButton107 As RadioButton
    Friend WithEvents RadioButton105 As RadioButton
    Friend WithEvents lblCOD As Label
    Friend WithEvents lblProm As Label
    Friend WithEvents lblSchedule As Label
    Friend WithEvents btnBodyUpdate As Button
End Class
End Namespace
