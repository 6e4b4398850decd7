Namespace Symeren
Partial Class frmSyuppin
    Inherits System.Windows.Forms.Form

    Public DangerousFrm As frmDangerous

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtTitle As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtShipStatus As System.Windows.Forms.Label
    Friend WithEvents lblShip As System.Windows.Forms.Label
    Friend WithEvents txtPublisher As System.Windows.Forms.Label
    Friend WithEvents lblPublisher As System.Windows.Forms.Label
    Friend WithEvents txtAuthor As System.Windows.Forms.Label
    Friend WithEvents lblAuthor As System.Windows.Forms.Label
    Friend WithEvents picBook As System.Windows.Forms.PictureBox
    Friend WithEvents txtFormattedPrice As System.Windows.Forms.Label
    Friend WithEvents lblFormattedPrice As System.Windows.Forms.Label
    Friend WithEvents txtPublicationDate As System.Windows.Forms.Label
    Friend WithEvents lblPublicationDate As System.Windows.Forms.Label
    Friend WithEvents lblSalesRank As System.Windows.Forms.Label
    Friend WithEvents grpGoodsExhibit As System.Windows.Forms.GroupBox
    Friend WithEvents lblShipRating5 As System.Windows.Forms.Label
    Friend WithEvents lblShipCondition5 As System.Windows.Forms.Label
    Friend WithEvents lblShipPrice5 As System.Windows.Forms.Label
    Friend WithEvents lblShipRating4 As System.Windows.Forms.Label
    Friend WithEvents lblShipCondition4 As System.Windows.Forms.Label
    Friend WithEvents lblShipPrice4 As System.Windows.Forms.Label
    Friend WithEvents lblShipRating3 As System.Windows.Forms.Label
    Friend WithEvents lblShipCondition3 As System.Windows.Forms.Label
    Friend WithEvents lblShipPrice3 As System.Windows.Forms.Label
    Friend WithEvents lblShipRating2 As System.Windows.Forms.Label
    Friend WithEvents lblShipCondition2 As System.Windows.Forms.Label
    Friend WithEvents lblShipPrice2 As System.Windows.Forms.Label
    Friend WithEvents lblShipRating1 As System.Windows.Forms.Label
    Friend WithEvents lblShipCondition1 As System.Windows.Forms.Label
    Friend WithEvents lblShipPrice1 As System.Windows.Forms.Label
    Friend WithEvents lblShipRating As System.Windows.Forms.Label
    Friend WithEvents lblShipCondition As System.Windows.Forms.Label
    Friend WithEvents lblShipPrice As System.Windows.Forms.Label
    Friend WithEvents lblLowestUsedPrice As System.Windows.Forms.Label
    Friend WithEvents txtTotalUsed As System.Windows.Forms.Label
    Friend WithEvents lblTotalUsed As System.Windows.Forms.Label
    Friend WithEvents lblChange As System.Windows.Forms.Label
    Friend WithEvents lblSKU As System.Windows.Forms.Label
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp10 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp9 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp8 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp7 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp5 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp4 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp3 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp2 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp6 As System.Windows.Forms.TextBox
    Friend WithEvents txtHelp1 As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents txtBuyPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtISBN As System.Windows.Forms.TextBox
    Friend WithEvents txtSKU As System.Windows.Forms.TextBox
    Friend WithEvents lblPrice As System.Windows.Forms.Label
    Friend WithEvents btnHelp10 As System.Windows.Forms.Button
    Friend WithEvents btnHelp9 As System.Windows.Forms.Button
    Friend WithEvents btnHelp8 As System.Windows.Forms.Button
    Friend WithEvents btnHelp7 As System.Windows.Forms.Button
    Friend WithEvents btnHelp5 As System.Windows.Forms.Button
    Friend WithEvents btnHelp4 As System.Windows.Forms.Button
    Friend WithEvents btnHelp3 As System.Windows.Forms.Button
    Friend WithEvents btnHelp2 As System.Windows.Forms.Button
    Friend WithEvents btnHelp6 As System.Windows.Forms.Button
    Friend WithEvents btnHelp1 As System.Windows.Forms.Button
    Friend WithEvents lblCommentHelp As System.Windows.Forms.Label
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents lblCondition As System.Windows.Forms.Label
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents lblBuyPrice As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblISBN As System.Windows.Forms.Label
    Friend WithEvents cmbChange As System.Windows.Forms.ComboBox
    Friend WithEvents btnYAuction As System.Windows.Forms.GroupBox
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnEnvirionment As System.Windows.Forms.Button
    Friend WithEvents btnCls As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnBatchExhibit As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnCommentCls As System.Windows.Forms.Button
    Friend WithEvents cmbOverSeaDeliv As System.Windows.Forms.ComboBox
    Friend WithEvents lblOverSeaDeliv As System.Windows.Forms.Label
    Friend WithEvents lblProcCont As System.Windows.Forms.Label
    Friend WithEvents txtASIN As System.Windows.Forms.Label
    Friend WithEvents btnAmazon As System.Windows.Forms.Button
    Friend WithEvents txtMyTotal As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTimeOut As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHighPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtLowPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numQuantity As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtCategory As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSalesRank As System.Windows.Forms.TextBox
    Friend WithEvents txtShippingPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblShippingPrice As System.Windows.Forms.Label
    Friend WithEvents lblYenn As System.Windows.Forms.Label
    Friend WithEvents btnAmazon2 As System.Windows.Forms.Button
    Friend WithEvents lblNewCart As System.Windows.Forms.Label
    Friend WithEvents lblOldCart As System.Windows.Forms.Label
    Friend WithEvents lblOldCart1 As System.Windows.Forms.Label
    Friend WithEvents lblNewCart1 As System.Windows.Forms.Label
    Friend WithEvents lblFBAJikohassou As System.Windows.Forms.Label
    Friend WithEvents chkCod As System.Windows.Forms.CheckBox
    Friend WithEvents chkCvs As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnAmazon3 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtMyTotalFBA As System.Windows.Forms.Label
    Friend WithEvents cmbShipGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblBigProduct As System.Windows.Forms.Label
    Friend WithEvents btnDangerous As System.Windows.Forms.Button
    Friend WithEvents lblOldMagazine As System.Windows.Forms.Label
    Friend WithEvents btnGoDeltaTracer As System.Windows.Forms.Button
    Friend WithEvents btnSymerenSave As System.Windows.Forms.Button

    Private objcolGoods As New Symeren.DataBase.dbGoodsInfoCol
    Private objGoodsInfo As GoodsInfo
    Private objGoodsOutLine As GoodsOutline
    Private amazonPageObjGoodsOutLine As GoodsOutline
    Private objGoodsOtherSeller As GoodsOtherSeller
    Private objGoodsRegist As GoodsRegist
    Private strComment As String
    Private intDefBuyPrice As Integer
    Private MainFrm As frmMain
    Private Output As String
    Private IdType As Integer
    Private isChangeDateFirst As Boolean
    Private sercher As System.Threading.Thread
    Public FrmError As frmError
    Public isFBA As Boolean
    Public Condition As Integer
    Public TotalLowPrice As Integer
    Private isSearching As Boolean = False
    Private isFormClosing As Boolean = False
    Public Shared batteries_required As Boolean
    Public Shared are_batteries_included As Boolean
    Public Shared battery_cell_composition As String
    Public Shared battery_type As String
    Public Shared number_of_batteries As String
    Public Shared battery_weight As String
    Public Shared number_of_lithium_ion_cells As String
    Public Shared number_of_lithium_metal_cells As String
    Public Shared lithium_battery_packaging As String
    Public Shared lithium_battery_energy_content As String
    Public Shared lithium_battery_weight As String
    Public Shared supplier_declared_dg_hz_regulation As String
    Public Shared hazmat_united_nations_regulatory_id As String
    Public Shared safety_data_sheet_url As String
    Public Shared item_weight As String
    Public Shared item_volume As String
    Public Shared flash_point As String
    Public Shared ghs_classification_class As String
    Public Shared item_weight_unit_of_measure As String
    Public Shared item_volume_unit_of_measure As String
    Public Shared lithium_battery_energy_content_unit_of_measure As String
    Public Shared lithium_battery_weight_unit_of_measure As String
    Public Shared battery_weight_unit_of_measure As String
    Private isHaveDangerousData As Boolean
    Private isFinishSerch As Boolean
    Private cmbConditionItem As String
    Private txtItemComment As String

    <System.Runtime.InteropServices.DllImport("USER32.DLL", EntryPoint:="SetForegroundWindow", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    Public Shared Event Message As EventHandler

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
