' Holds the main window's share of frmMain: its menu, button, text, picture and browser controls,
' references to the other forms it works with, and fields for account, expiry, version and upload
' state. Each field starts at its type's default (Nothing, False or DateTime.MinValue) until other
' code assigns it. Option Strict Off allows late-bound calls and implicit narrowing conversions
' anywhere in this file.
Option Strict Off

Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Threading
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Collections.Concurrent
Imports Newtonsoft.Json.Linq

Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so a handler bound with a Handles clause is detached from the old
    ''' control and attached to the new one whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents FBAデータ取り込みToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Symerenフォルダ変更ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents txtSymerenTusin As RichTextBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents btnQuatetiaSyuppin As Button
    Friend WithEvents btnUpdate As Button
    Friend WithEvents wbrAmazonReport As WebBrowser
    Friend WithEvents ツールToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents データ取り込みToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 月次レポートToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents アップロード状況ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 商品データ全出力ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents バックアップToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents リストアToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 疾風からの取り込みToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents せど楽サーバーにデータベースアップロードToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lblRammes As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 動画説明を見るにはココをクリックToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Shared, so handlers subscribe to the class rather than to one form instance, and a raise
    ''' from any frmMain code reaches all of them.
    ''' </summary>
    Public Shared Event Message As EventHandler

    ''' <summary>
    ''' This is the ANSI entry point. It returns 0 when no top-level window matches, and Nothing for
    ''' the class name matches any class. The strings go as LPStr: Mono cannot pass a Declare's ByVal String
    ''' (VBByRefStr) when it is Nothing or holds Japanese.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" _
        (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Int32


    ''' <summary>
    ''' These form references stay Nothing until assigned, so each use needs a Nothing check first.
    ''' </summary>
    Public PriceChgFrm As frmPriceChgMWS

    Public FBADataConvertFrm As frmFBADataConvert
    Public SyuppinFrm As frmSyuppin  '出品画面（単品、小口）
    Public SelvotroSyuppinFrm As frmSelvotroSyuppin
    Public Jutyu As frmJutyu
    Public FBAJutyu As frmJutyuFBA
    Public KensakuFrm As frmKensaku
    Public KakusyuSetteiFBA As frmKakusyuSetteiFBA
    Public UpLoadStatusFrm As frmUpLadStatus
    Public MWSUploadStatusFrm As frmMWSUploadStatus

    Public MonthryReporFrm As frmMonthlyReport
    Public MdbBreakFrm As frmMdbBreak
    Public ListViewFrm As frmListView
    Public RestorePriceFrm As frmRestorePrice
    Public FBADataImportFrm As frmFBADataImport
    Public PreviewFrm As frmPreview
    Public PrintAllFrm As frmPrintAll
    Dim PassURL As String
    Dim isKeiyaku As Boolean
    ''' <summary>
    ''' Until assigned this is DateTime.MinValue, earlier than any real date, so comparing it with
    ''' Now before it is loaded would treat the limit as already passed.
    ''' </summary>
    Private SiyouKigen As DateTime
    Dim KojinMessage As String
    Dim isKigen As Boolean
    Dim isRam As Boolean
    Dim UrlYouTube As String
    Dim ZIPURL As String
    Dim OldStartPGName As String
    Dim isStpgVu As Boolean
    Dim isVERUP As Boolean
    Public FolderName As String

    Private TurboEndTime As DateTime
    Private checkId As String     ' 軽量エラー通知テキストファイル差分チェック用のID.IDは1日1回更新する想定.
    ''' <summary>
    ''' Nothing until assigned, so reading its Length before then throws NullReferenceException.
    ''' </summary>
    Public latestUploadStatuses As String()

    ''' <summary>
    ''' Holds a single Thread reference; assigning a new thread here drops the reference to an
    ''' earlier one without stopping it.
    ''' </summary>
    Private checkTaskThread As Thread

End Class
End Namespace
