' Declares the controls and a few state fields of a tabbed Windows Forms settings window; nothing
' here runs logic. Each control is a Friend WithEvents field, so other code in the same assembly
' can reach it, and any part of this partial class can bind event handlers to it with Handles
' clauses. The controls remain Nothing until some other code creates and assigns them.
Imports Symeren.Modules
Imports Symeren.FBAModules
Imports Symeren.KeepaModules
Imports Newtonsoft.Json

Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Top-level TabControl of the window, which sits alongside the Save and Quit buttons declared
    ''' below.
    ''' </summary>
    Friend WithEvents tbcEnvironment As System.Windows.Forms.TabControl
    Friend WithEvents tbpChgPrice2 As System.Windows.Forms.TabPage
    Friend WithEvents grpMailRecive As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Pairs with txtRegular and the numbered chbRegular1 to chbRegular3 and cmbRegular1 to
    ''' cmbRegular3 fields, one checkbox and one combo box per numbered entry.
    ''' </summary>
    Friend WithEvents chbRegular As System.Windows.Forms.CheckBox
    Friend WithEvents txtRegular As System.Windows.Forms.TextBox
    Friend WithEvents lblRegular As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chbRegular1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chbRegular2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chbRegular3 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbRegular1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbRegular2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbRegular3 As System.Windows.Forms.ComboBox
    Friend WithEvents grpSigneture As System.Windows.Forms.GroupBox
    Friend WithEvents tbpChgPrice1 As System.Windows.Forms.TabPage
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents grpChgPrice2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents tbpEtc As System.Windows.Forms.TabPage
    Friend WithEvents tbpMail1 As System.Windows.Forms.TabPage
    Friend WithEvents tbpMail2 As System.Windows.Forms.TabPage
    Friend WithEvents grpOrderConfirm As System.Windows.Forms.GroupBox
    Friend WithEvents txtOConfGreet1 As System.Windows.Forms.TextBox
    Friend WithEvents lblOConfGreet1 As System.Windows.Forms.Label
    Friend WithEvents grpDeliveryAttention As System.Windows.Forms.GroupBox
    Friend WithEvents lblDelivAttenGreet As System.Windows.Forms.Label
    ''' <summary>
    ''' Declared as a TabControl, not a TabPage, even though it uses the tbp prefix that the other
    ''' fields reserve for tab pages.
    ''' </summary>
    Friend WithEvents tbpDelivCompGreet As System.Windows.Forms.TabControl
    Friend WithEvents lblDelivCompGreet As System.Windows.Forms.Label
    Friend WithEvents tbpYamato As System.Windows.Forms.TabPage
    Friend WithEvents tbpSagawa As System.Windows.Forms.TabPage
    Friend WithEvents tbpSashi As System.Windows.Forms.TabPage
    Friend WithEvents tbpYupack As System.Windows.Forms.TabPage
    Friend WithEvents tbp500 As System.Windows.Forms.TabPage
    Friend WithEvents tbpOther1 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Each carrier-named text box has a tab page field of the matching name declared above it.
    ''' </summary>
    Friend WithEvents txtYamato As System.Windows.Forms.TextBox
    Friend WithEvents txtSagawa As System.Windows.Forms.TextBox
    Friend WithEvents txtSash As System.Windows.Forms.TextBox
    Friend WithEvents txtYuPack As System.Windows.Forms.TextBox
    Friend WithEvents txt500 As System.Windows.Forms.TextBox
    Friend WithEvents txtOther1 As System.Windows.Forms.TextBox
    Friend WithEvents tbpOrderSheet As System.Windows.Forms.TabPage
    Friend WithEvents grpOrderSheet As System.Windows.Forms.GroupBox
    Friend WithEvents ckbSeparatePrint As System.Windows.Forms.CheckBox
    Friend WithEvents grbGoodsSet As System.Windows.Forms.GroupBox
    Friend WithEvents ckbComment As System.Windows.Forms.CheckBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents ckbSKU As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSKU As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbOverSeaDeliv As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCondition2 As System.Windows.Forms.ComboBox
    Friend WithEvents txtSigName As System.Windows.Forms.TextBox
    Friend WithEvents txtDeliveryGreeting As System.Windows.Forms.TextBox
    Friend WithEvents grpChgPrice1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtUnderPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label

    ''' <summary>
    ''' Dim at class level makes this Private, and a Boolean starts False until code sets it.
    ''' </summary>
    Dim isTestPass As Boolean '各項目のテスト用フラグ

    ''' <summary>
    ''' Private Integer that starts at 0 until assigned.
    ''' </summary>
    Dim intDeliverNo As Integer

    ''' <summary>
    ''' Private reference that is Nothing until code assigns it, so any use before that raises a
    ''' NullReferenceException.
    ''' </summary>
    Dim MainFrm As frmMain

    ''' <summary>
    ''' Shared, so the event belongs to the class rather than to one form. A handler added through
    ''' any instance stays attached after that form closes, and raising the event reaches every such
    ''' handler.
    ''' </summary>
    Private Shared Event Message As EventHandler

    ''' <summary>
    ''' Friend, unlike the neighbouring form references, so other types in the assembly can set or
    ''' read it.
    ''' </summary>
    Friend ptrJutyu As frmJutyu
    ''' <summary>
    ''' Private and Nothing until assigned, like MainFrm above.
    ''' </summary>
    Private OAuthFrm As frmOAuth

End Class
End Namespace
