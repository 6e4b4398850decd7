' Declares the state of a Windows Forms form. Control fields are declared WithEvents so that
' handlers can bind to them with Handles clauses. Shared integers hold print positions, page
' counts and start offsets, and per-instance fields hold the current selection, a blink timer and
' status flags. Shared fields belong to the type rather than to one form, so every instance reads
' and writes the same values. Numeric fields start at 0, Booleans at False, and the array, font
' and string fields at Nothing until code assigns them.
Imports System
Imports System.Threading
Imports system.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports Symeren.CoreComponent.DB
Imports Symeren.CoreComponent.ConvertFromTo
Imports Symeren.CoreComponent.SubComponent
Imports Newtonsoft.Json

Imports VBReport
Imports VBReport.Dynamic
Imports VBReport.CellReport
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports ICSharpCode.SharpZipLib
Imports System.Web
Imports System.Timers
Imports WshShell = IWshRuntimeLibrary.WshShell
Imports Timer = System.Timers.Timer
Imports System.Text.Json
Imports System.Linq.Expressions
Imports System.Management
Namespace Symeren
Partial Public Class frmJutyu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so the position and label count outlive a single print run; a new run sees the
    ''' previous run's values unless they are set again.
    ''' </summary>
    Private Shared printingPosition As Integer
    Private Shared printingLabelCount As Integer
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkTestPrint As System.Windows.Forms.CheckBox
    Friend WithEvents lblExpedited As System.Windows.Forms.Label
    ''' <summary>
    ''' Stays Nothing until assigned, so any drawing that uses it must run after it is set.
    ''' </summary>
    Private Shared printFont As Font
    ''' <summary>
    ''' Nothing until assigned; taking Length or indexing it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private Shared AsinBarcodeList As String()

    ''' <summary>
    ''' Page counts and start positions default to 0 and, being Shared, keep their last values after
    ''' a print job ends.
    ''' </summary>
    Private Shared PickingPages As Integer
    Private Shared YupriPages As Integer
    Private Shared YupriStartPos As Integer

    Private Shared AtenaPages As Integer
    Private Shared AtenaStartPos As Integer

    ''' <summary>
    ''' Six Shared integers for Atena printing; all start at 0 and carry over between jobs because
    ''' nothing ties them to one form instance.
    ''' </summary>
    Private Shared AtenaNextReadPoint As Integer
    Private Shared AtenaNextOglIndex As Integer
    Private Shared AtenaSerialNo As Integer
    Private Shared AtenaTopPos As Integer
    Private Shared AtenaLeft1Pos As Integer
    Private Shared AtenaLeft2Pos As Integer

    Friend WithEvents btnPickingCSV As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnReserveAnOrder As System.Windows.Forms.Button
    Friend WithEvents tbpReserveAnOrder As System.Windows.Forms.TabPage
    Friend WithEvents btnReleaseAnOrder As System.Windows.Forms.Button
    Friend WithEvents lstReserveAnOrder As System.Windows.Forms.ListBox

    ''' <summary>
    ''' Public Shared, so any code in the program can read or set it without a reference to a form.
    ''' </summary>
    Public Shared SearchStr As String
    ''' <summary>
    ''' Shared like the counters above, so settings made by one form instance apply to all of them.
    ''' </summary>
    Private Shared PickingListPrintCount As Integer
    Private Shared PickingListMultipleCount As Integer
    Private Shared PickingFindIndexType As Integer
    Private Shared PickingFindIndexStart As Integer
    Private Shared PickingFindIndexWidth As Integer

    Friend WithEvents btnBacktoShippingMailSend As System.Windows.Forms.Button
    Friend WithEvents btnNeedsTrackingNo As System.Windows.Forms.Button
    Friend WithEvents txtSuspended As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnSelectAllSuspended As Button
    Friend WithEvents btnNoNeedTrackingNo As Button
    Friend WithEvents btnClickPost As Button
    Friend WithEvents btnB2 As Button
    Friend WithEvents chkPrintMethod As CheckBox
    Friend WithEvents txtXPosR As TextBox
    Friend WithEvents txtXPosL As TextBox
    Friend WithEvents txtYPos As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label16 As Label
    ''' <summary>
    ''' WithEvents lets its DoWork and RunWorkerCompleted handlers attach by Handles clause; DoWork
    ''' runs off the UI thread and must not touch controls directly.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LabelInfo As Label
    Friend WithEvents CellReport1 As JalvoRia.VBReport.CellReport
    ''' <summary>
    ''' Not declared WithEvents, so its events can only be handled through AddHandler, not Handles.
    ''' </summary>
    Private previewForm As frmPreview
    Friend WithEvents btnShippingExcel As Button
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbcSelles As System.Windows.Forms.TabControl
    Friend WithEvents tbpOrderMail As System.Windows.Forms.TabPage
    Friend WithEvents tbpOrderSheet As System.Windows.Forms.TabPage
    Friend WithEvents tbpOrderConfirm As System.Windows.Forms.TabPage
    Friend WithEvents tbpAddressLetter As System.Windows.Forms.TabPage
    Friend WithEvents tbpDeliveryAttention As System.Windows.Forms.TabPage
    Friend WithEvents btnMailDelete As System.Windows.Forms.Button
    Friend WithEvents grbSellesInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lblRecMail As System.Windows.Forms.Label
    Friend WithEvents lblOrderSheetPrint As System.Windows.Forms.Label
    Friend WithEvents lblOrderConfirm As System.Windows.Forms.Label
    Friend WithEvents lblDeliveryAttention As System.Windows.Forms.Label
    Friend WithEvents lblAddressLetter As System.Windows.Forms.Label
    Friend WithEvents lblKen01 As System.Windows.Forms.Label
    Friend WithEvents lblKen02 As System.Windows.Forms.Label
    Friend WithEvents lblKen03 As System.Windows.Forms.Label
    Friend WithEvents lblKen05 As System.Windows.Forms.Label
    Friend WithEvents lblKen04 As System.Windows.Forms.Label
    Friend WithEvents btnBatchPrint As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnNoPrint As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents grbOrderSheetInfo As System.Windows.Forms.GroupBox
    Friend WithEvents btnOrderConfPrev As System.Windows.Forms.Button

    ''' <summary>
    ''' メインフォーム
    ''' </summary>
    Private MainFrm As frmMain

    ''' <summary>
    ''' メッセージイベント
    ''' </summary>
    Public Shared Event Message As EventHandler

    ''' <summary>
    ''' 現在選択中の受注情報
    ''' </summary>
    Private NowSelectOrder As ReportOrder
    ''' <summary>
    ''' 現在選択中のサイト毎決算データのインデックス
    ''' </summary>
    Private NowSelectGoodsNo As Integer

    ''' <summary>
    ''' Public instance field, so each form holds its own value, unlike the Shared counters; it
    ''' starts at 0.
    ''' </summary>
    Public ZenjutyDays As Integer

    Private isSyukaHyo As Boolean
    Private getOrderMWSParamType As Integer
    Private getOrderMWSParam As Integer

    ''' <summary>
    ''' Timer is aliased to System.Timers.Timer, so Elapsed is raised on a thread-pool thread unless
    ''' SynchronizingObject is set, and changing a button from it needs Invoke or that property.
    ''' </summary>
    Private blinkTimer As Timer 'クリアボタン点滅タイマー
    Private isCanceled As Boolean ''キャンセル・確認・発送通知
    ''' <summary>
    ''' Starts False with each new form instance.
    ''' </summary>
    Private isGetOrderMWSDone As Boolean

End Class
End Namespace
