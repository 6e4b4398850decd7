' Declares the controls and state fields of a partial Windows Forms form class and disposes its
' designer component container. The controls are declared WithEvents so handler methods elsewhere
' in the class can attach to them with Handles clauses. The other fields hold settings, flags and
' references to other forms, and start at their type defaults until code sets them.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Symeren.CoreComponent
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Web
Imports System.Diagnostics

Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally ensures the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' Owned components are released only on an explicit Dispose (disposing True); when
            ' called from finalization, managed objects must not be touched. Components stays
            ' Nothing if the designer never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Calling the base last lets the Form tear down its own handle and child controls
            ' after the components it owns are gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents 操作マニュアルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents バージョン情報ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents エラーログToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents アップロード確認ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbKagen As System.Windows.Forms.ComboBox
    Friend WithEvents cmbJogen As System.Windows.Forms.ComboBox
    Friend WithEvents lblFBAJikohassou As System.Windows.Forms.Label
    Friend WithEvents BtnMailAllR As System.Windows.Forms.Button
    Friend WithEvents BtnMailR As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbGene As System.Windows.Forms.ComboBox
    Friend WithEvents chkMailAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkCod As System.Windows.Forms.CheckBox
    Friend WithEvents chkCvs As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 動画説明はここをクリックToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 価格最適化処理内容確認表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents cmbShipGroup As ComboBox
    Friend WithEvents Label15 As Label

    ''' <summary>
    ''' Being Shared, this event belongs to the class rather than to an instance, so a handler added
    ''' once receives raises from any instance and stays referenced until removed.
    ''' </summary>
    Public Shared Event Message As EventHandler
    Public MainFrm As frmMain
    Public isFBA As Boolean
    'リモートコマンド用


    Private RemoteOrderCommand As String
    Private RemoteOrderCategory As String
    Private RemoteOrderASIN As String

    Public RemoteCategoryList As String
    Public isAutoTuika As Boolean

    ''' <summary>
    ''' Integer fields start at 0 until assigned.
    ''' </summary>
    Private defSiire As Integer
    Private defHaisou As Integer

    ''' <summary>
    ''' Textチェンジを初回のみするようにするフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Dim isChangeDateFirst As Boolean

    Private defKagen As Integer
    Private defJogen As Integer
    ''' <summary>
    ''' Nothing until a text box is assigned, so readers must check before use.
    ''' </summary>
    Dim nowSelectTextbox As TextBox
    Dim SelectionString As String
    Dim selectionStart As Integer
    Public SyosaiMenuFrm As frmSelvotroSyosaiMenu
    Dim NowTabIndex As Integer
    Dim PassURL As String
    Dim isKeiyaku As Boolean
    ''' <summary>
    ''' A Date field starts at Date.MinValue until assigned.
    ''' </summary>
    Dim SiyouKigen As Date
    Dim KojinMessage As String

    ''' <summary>
    ''' As a Const, the value is copied into callers at compile time, so code in other assemblies
    ''' needs rebuilding if it changes.
    ''' </summary>
    Public Const Mdb_Name As String = "QuatetiaDataBase.mdb"
    Public MWSUploadStatusFrm As frmMWSUploadStatus
    Public shuppinnumber As Integer
    Dim isSameAsinCond As Boolean
    ''' <summary>
    ''' Boolean fields start False until code sets them.
    ''' </summary>
    Dim isJAN As Boolean

End Class
End Namespace
