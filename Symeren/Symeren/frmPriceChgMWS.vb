' Declares the control fields, the constructor and the disposal of a Windows Forms price-change
' window, together with the state this window keeps and shares. The constructor must build the
' controls before any WithEvents field is used, and Dispose frees the designer's component
' container before the base form tears down its own resources. The Public Shared fields are not
' tied to any instance: every window of this class, and any other code, reads and writes the same
' copy. Two System.Timers.Timer fields and a BackgroundWorker give this form ways to run work away
' from the UI thread.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent creates and lays out the controls. Until it returns, every WithEvents
    ''' control field below is Nothing, so no code in the constructor may touch a control before
    ''' this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, not for finalization. The check on
        ' components covers the case where the container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not disposing is True, so the form's window handle and
        ' child controls are released on both paths.
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new object to a field
    ''' moves those handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnUpLoad As System.Windows.Forms.Button
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents chkAutoUpload As System.Windows.Forms.CheckBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents btnCansel As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSymerenRegiste As System.Windows.Forms.Button
    Friend WithEvents chkAutoShutDown As System.Windows.Forms.CheckBox
    Friend WithEvents chkRenzokuSaitekika As System.Windows.Forms.CheckBox
    Friend WithEvents numSaitekikaKankaku As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gpbRenzoku As System.Windows.Forms.GroupBox
    Friend WithEvents lblProcess As System.Windows.Forms.Label
    Friend WithEvents btnExcell As System.Windows.Forms.Button

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents chkDivision As System.Windows.Forms.CheckBox
    Friend WithEvents chkSuccessively As System.Windows.Forms.CheckBox
    Friend WithEvents chkkasaijo As System.Windows.Forms.CheckBox
    Friend WithEvents btnLimit As System.Windows.Forms.Button
    Friend WithEvents btnNoLimit As System.Windows.Forms.Button
    Friend WithEvents btnSetKaSaiJo As System.Windows.Forms.Button
    Friend WithEvents btnClearKaSaiJo As System.Windows.Forms.Button
    Friend WithEvents btnAllDelite As System.Windows.Forms.Button
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents chkFastDB As CheckBox
    Friend WithEvents rdoFontSmall As RadioButton
    Friend WithEvents rdoFontLarge As RadioButton
    Friend WithEvents Panel1 As Panel
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so its handler must not touch the form's controls
    ''' directly.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents chkFbaUpdate As CheckBox

    Private MainFrm As frmMain

    Private dtSet As DataSet
    Private dtSetLimit As DataSet
    Private dtTbl As DataTable

    Private Done As Boolean
    Private isStart As Boolean                                              '改定スタートボタンを押したかどうか
    Private cansel As Boolean                                               '中止ボタンを押したかどうか
    Private t As System.Threading.Thread

    Public LimitFrm As frmLimit
    Public strLimit As String
    ''' <summary>
    ''' Because the event is Shared, handlers attach to the class rather than to a form. A
    ''' subscriber stays reachable until it removes its handler.
    ''' </summary>
    Public Shared Event Message As EventHandler

    ''' <summary>
    ''' These collections are created once, the first time the class is used, and closing a form
    ''' does not clear them.
    ''' </summary>
    Public Shared ErrorSKUList As New List(Of String)
    Public Shared OptimizationTimesHT As New Hashtable
    Private NextStartTime As System.DateTime

    ''' <summary>
    ''' These Shared settings start at False or 0 and hold one value for the whole process. A change
    ''' made through one form applies to every other instance.
    ''' </summary>
    Public Shared isLowRating As Boolean
    Public Shared LowRatingLimit As Integer
    Public Shared isHighUnderLimitNoIgnore As Boolean
    Public Shared isCartNotPriceChange As Boolean
    Public Shared isSinpinNotPriceChange As Boolean
    Public Shared isHoboSinpinNotPriceChange As Boolean

    Public Shared isBigShop As Boolean
    Public Shared HightEvaluationLimit As Integer
    Public Shared isFBAOnly As Boolean
    Public Shared isNotFBAOnly As Boolean
    Public Shared NotFBAOnly As Double
    Public Shared isRemoveUsed As Boolean
    Public Shared isAmazonCartYen As Boolean
    Public Shared AmazonCartYen As Integer
    Public Shared isAmazonCartPercent As Boolean
    Public Shared AmazonCartPercent As Double
    Public Shared isNewCartYen As Boolean
    Public Shared NewCartYen As Integer
    Public Shared isNewCartPercent As Boolean
    Public Shared NewCartPercent As Double
    Public Shared isUsedCartYen As Boolean
    Public Shared UsedCartYen As Integer
    Public Shared isUsedCartPercent As Boolean
    Public Shared UsedCartPercent As Double
    Public Shared isUnderPriceSiire As Boolean
    Public Shared UnderPriceSiire As Integer
    Public Shared isFBALowPrice As Boolean
    Public Shared FBALowPrice As Integer
    Public Shared isKaYen As Boolean
    Public Shared KaYen As Integer
    Public Shared KaPercent As Double
    Public Shared NewCompare As Double
    Public Shared isUpConditionOnly As Boolean
    Public Shared UpConditionOnlyPercent As Double
    Public Shared isDownConditionOnly As Boolean
    Public Shared BoosterLevel As Integer
    Public Shared AmazonIgnore As Integer

    Public isSendOpeLog As Boolean
    Public asinupdatecount As Integer

    Private invalidList As New List(Of String)

    Public Shared PriceChgStartTime As System.DateTime
    ''' <summary>
    ''' The interval is in milliseconds, so Elapsed fires every 10 seconds once the timer is
    ''' started; a new Timer is not enabled. Unless SynchronizingObject is set, Elapsed runs on a
    ''' thread-pool thread.
    ''' </summary>
    Private WithEvents SaitekikaTimer As New System.Timers.Timer(10000)
    ''' <summary>
    ''' 60000 milliseconds gives one Elapsed event per minute after Start, with the same threading
    ''' rule as the timer above.
    ''' </summary>
    Private WithEvents RemoteTimer As New System.Timers.Timer(60000)

    Private seqDtTbl As DataTable

    Public Shared isPriceChangeFinish As Boolean

    Public Shared NowDate_bak As DateTime

    Public Shared LimitFullfillmentType As Integer = 0

    ''' <summary>
    ''' Version stays Nothing until some code assigns it, so readers must allow for Nothing.
    ''' </summary>
    Public Shared Version As String

    Public Shared AllUploadCount As Integer
    Public Shared MarketLowPrice As Integer
    Public Shared MarketPlacePrimeShipGroup As String

End Class
End Namespace
