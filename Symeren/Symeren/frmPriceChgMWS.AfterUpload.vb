' Finishes a price optimization run and handles what follows it. A background worker's DoWork
' calls Upload_PriceChageAfter, which rebinds the grid to the result table sorted by diff and may
' start an upload. It then reports remote status, clears a stored token-error notice, takes a
' daily database copy and may shut the PC down. Helpers supply grid column widths, decide whether
' a goods item belongs to a target ship group, and build placeholder rows for SKUs that appear
' both in a given list and in ErrorSKUList. The steps share dtTbl or seqDtTbl, the form's
' checkboxes and isStart.
Option Explicit On

Imports System.IO
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Timers
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Symeren.VblUnitConvert
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Collections.Concurrent


Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

#Region "パラメーター"

    ''' <summary>
    ''' Known column names get fixed widths, and a dataGridFontSize of exactly 1 selects the wider
    ''' value. For example, "ranking" gives 80 at size 1 and 50 otherwise. Any other name returns
    ''' the width argument, which is 0 when omitted.
    ''' </summary>
    Private Function GetWidth(ByVal mappingName As String, ByVal dataGridFontSize As Integer, Optional ByVal width As Integer = 0) As Integer
        Select Case mappingName
            Case "Product-id"
                Return 100
            Case "SKU"
                Return 110
            Case "beforePrice", "afterPrice"
                If dataGridFontSize = 1 Then
                    Return 60
                Else
                    Return 40
                End If
            Case "diff", "SiirePrice"
                If dataGridFontSize = 1 Then
                    Return 50
                Else
                    Return 40
                End If
            Case "ranking"
                If dataGridFontSize = 1 Then
                    Return 80
                Else
                    Return 50
                End If
            Case "HighPrice", "LowPrice"
                If dataGridFontSize = 1 Then
                    Return 50
                Else
                    Return 30
                End If
            Case "NewCart", "price1", "price2", "price3", "price4", "price5"
                If dataGridFontSize = 1 Then
                    Return 110
                Else
                    Return 80
                End If
            Case Else
                Return width
        End Select
    End Function

    ''' <summary>取得対象の商品On/Off確認</summary>
    Public Function getMarketPlacePrimeJudgment(ByVal goods As Goods, ByVal marketPlaceShipGroups As String) As Boolean
        Dim ShipGroupTargetScope() As String
        Dim ShipGroup As String

        ' ShipGroup:AMAZON_JP_PM　バージョン
        For Each strYobi In goods.Yobi.Split(Chr(13))
            ' Yobi is split into lines on CR, and each line has tabs and LFs stripped before being
            ' split on ':'. For "ShipGroup:AMAZON_JP_PM", ShipGroup becomes "AMAZON_JP_PM". When
            ' several lines match, the last one wins, and text after a second colon is dropped.
            Dim strYobis() As String = strYobi.Replace(Chr(9), "").Replace(Chr(10), "").Split(":")
            ' The negated condition means there are at least two pieces and the first is exactly
            ' "ShipGroup".
            If Not (strYobis.Length <= 1 Or strYobis(0) <> "ShipGroup") Then
                ShipGroup = strYobis(1)
            End If
        Next

        ' The target list is tab-separated and must match exactly. If no ShipGroup line was found,
        ' ShipGroup stays Nothing and matches none of the split strings, so a goods item with a
        ' non-empty Media also returns False.
        ShipGroupTargetScope = marketPlaceShipGroups.Split(Chr(9))
        If String.IsNullOrEmpty(goods.Media) AndAlso Array.IndexOf(ShipGroupTargetScope, ShipGroup) <> -1 Then
            Return True
        Else
            Return False
        End If

    End Function

    Delegate Sub setTextCallback(ByVal obj As Object, ByVal Ctrl As Object)

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' DoWork runs on the worker thread, so the follow-up touches controls only through
        ' setCtrl.
        Upload_PriceChageAfter()
    End Sub

    Private Sub Upload_PriceChageAfter()
        UtilSymeren.ErrorLog("Upload_PriceChageAfter() start.", True)
        ' seqDtTbl takes priority over dtTbl when it has been built.
        setCtrl(dtSet, DataGrid1)
        If (seqDtTbl Is Nothing) Then
            ' diff is afterPrice minus beforePrice, so ascending order lists the largest price
            ' cuts first.
            Dim objView1 As New DataView(dtTbl, "", "diff ASC", DataViewRowState.CurrentRows)
            setCtrl(objView1, DataGrid1)
        Else
            Dim objView1 As New DataView(seqDtTbl, "", "diff ASC", DataViewRowState.CurrentRows)
            setCtrl(objView1, DataGrid1)
        End If
        RaiseEvent Message("価格最適化が完了しました。")
        UtilSymeren.ErrorLog("Upload_PriceChageAfter() 価格最適化が完了しました。", True)

        ' Automatic upload happens here only outside successive mode.
        If chkAutoUpload.Checked AndAlso Not chkSuccessively.Checked Then
            UpLoad(Me, False, False, Nothing)
        End If

        '商品マスタDB更新が完了したら完了報告
        If UtilSymeren.RemoteProgram.Contains("PRICECHANGE") Then
            ' Status 9 is reported only when the remote program string contains PRICECHANGE.
            UtilSymeren.PutRemoteOrderStatus(9)
        End If

        'トークンエラー対策メッセージ・クリア
        Try
            ' Removes the ';'-prefixed token-error notice from the Message of the current password
            ' row, with apostrophes in the ID doubled. A negative result is logged, and exceptions
            ' are caught so the remaining steps still run.
            If UtilSymeren.WriteDBRam("UPDATE Password SET [Message] = REPLACE([Message],';" & "リフレッシュトークンの有効期限切れ、またはAmazon障害の可能性があります。リフレッシュトークンの再取得は、せど楽通信「せど楽MK-Ⅱ、Proリフレッシュトークン再取得について」を参考にご対応ください。Amazon障害の可能性がある場合は、しばらくしてからお試しください。','') WHERE PasswordID='" & Replace(CStr(Parameters.PasswordID), "'", "''") & "'") < 0 Then
                UtilSymeren.ErrorLog("トークンエラー対策メッセージの更新に失敗しました。", False)
            End If
        Catch ex As Exception
            UtilSymeren.ErrorLog("最適化後トークンエラー対策メッセージの更新に失敗。" & ex.ToString, False)
        End Try

        'シャットダウン中にDB破損の可能性があるため、バックアップ!
        Try
            ' A copy is made only when today's folder already exists and does not yet hold the
            ' database, which gives at most one copy per day. The folder name is the short date
            ' with '/' removed, so it depends on the culture's date format.
            If System.IO.Directory.Exists(UtilSymeren.SymerenFolder & "\BackUp\" & Now().ToShortDateString.Replace("/", "")) Then
                If Not System.IO.File.Exists(UtilSymeren.SymerenFolder & "\BackUp\" & Now().ToShortDateString.Replace("/", "") & "\SymerenDataBase.mdb") Then
                    System.IO.File.Copy(UtilSymeren.SymerenFolder & "\SymerenDataBase.mdb", UtilSymeren.SymerenFolder & "\BackUp\" & Now().ToShortDateString.Replace("/", "") & "\SymerenDataBase.mdb", True)
                End If
            End If
        Catch ex As Exception
            UtilSymeren.ErrorLog("最適化時の自動バックアップに失敗。" & ex.ToString, False)
        End Try

        ' The remote timer is stopped before PC:Stop is reported and the shutdown starts.
        If chkAutoShutDown.Checked Then
            RemoteTimer.Enabled = False
            UtilSymeren.PutRemotePCStatus("PC:Stop")
            RaiseEvent Message("自動シャットダウンを開始します。")
            UtilSymeren.ShutDown()
        End If

        ' When auto-upload is on, the buttons stay disabled; otherwise they are re-enabled and the
        ' progress bar is shown as full.
        If Not chkAutoUpload.Checked Then
            setCtrl(True, btnExcell)
            setCtrl(True, btnUpLoad)
            setCtrl(True, btnSymerenRegiste)
            setCtrl(True, btnAllDelite)
            setCtrl(Me.ProgressBar1.Maximum, ProgressBar1)
        End If
        setCtrl("", lblProcess)
        ' Clearing isStart marks the run as finished.
        isStart = False

        ' In continuous optimization mode, PC:Stop is not reported here.
        If Not chkRenzokuSaitekika.Checked Then
            UtilSymeren.PutRemotePCStatus("PC:Stop")
        End If
    End Sub
#End Region

    Private Sub chkFbaUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles chkFbaUpdate.CheckedChanged
        '現状のチェック状態をグローバル変数に保持
        Parameters.SaitekikaFbaUpdateFlag = chkFbaUpdate.Checked
    End Sub

    ''' <summary>
    ''' Builds unattached rows from dtTbl.NewRow for SKUs found in both lists. When no SKU
    ''' qualifies, the function ends without a Return, so the caller gets Nothing rather than an
    ''' empty list.
    ''' </summary>
    Private Function ViewInvalidSKUDate(ByVal InvalidSKUList As List(Of String)) As List(Of DataRow)
        Dim dRow As DataRow
        Dim dSet As DataSet
        Dim SKUString As String
        Dim goods As Goods
        Dim InvalidDataRowList As List(Of DataRow) = New List(Of DataRow)

        For Each SKU In InvalidSKUList
            If ErrorSKUList.Contains(SKU) Then
                ' Each SKU is quoted and prepended, so A then B gives "'B','A',". TrimEnd then
                ' removes the trailing comma.
                SKUString = "'" & Replace(SKU, "'", "''") & "'," & SKUString
            End If
        Next

        If SKUString IsNot Nothing Then
            SKUString = SKUString.TrimEnd(",")
            dSet = UtilSymeren.ReadDB("SELECT * FROM goods WHERE goods.SKU in (" & SKUString & ")", "goods")

            If dSet IsNot Nothing Then
                For Each dr As DataRow In dSet.Tables(0).Rows
                    goods = New Goods(dr)
                    dRow = dtTbl.NewRow
                    dRow("beforePrice") = dr("CurrentPrice")
                    ' The title is prefixed with "X" to set these rows apart in the grid.
                    Dim title As String = "X" & dr("Title").ToString
                    dRow("goods") = goods
                    dRow("title") = title
                    dRow("Product-id") = dr("Product-id")
                    dRow("SKU") = dr("SKU")
                    dRow("ranking") = dr("CurrentRanking")
                    dRow("quantity") = dr("Quantity")
                    dRow("HighPrice") = dr("HighPrice")
                    dRow("LowPrice") = dr("LowPrice")
                    dRow("SiirePrice") = dr("PurchasePrice")
                    '仮に全てセットする
                    dRow("anyquantity") = 0
                    ' Offer and cart columns are filled with blanks because no price lookup is
                    ' done for these SKUs.
                    dRow("cond1") = ""
                    dRow("price1") = ""
                    dRow("cond2") = ""
                    dRow("price2") = ""
                    dRow("cond3") = ""
                    dRow("price3") = ""
                    dRow("cond4") = ""
                    dRow("price4") = ""
                    dRow("cond5") = ""
                    dRow("price5") = ""
                    dRow("shippingPrice") = ""
                    dRow("NewCart") = ""
                    dRow("UsedCart") = ""
                    dRow("afterPrice") = 0
                    ' With afterPrice at 0, diff is minus beforePrice. For example, a beforePrice
                    ' of 1500 gives -1500, which puts these rows at the top of the diff ASC view.
                    dRow("diff") = dRow("afterPrice") - dRow("beforePrice")
                    dRow("NoCompare") = ""
                    dRow("condition") = ""
                    dRow("Longterm") = ""
                    dRow("NotPriceChange") = dr("NotPriceChange")
                    dRow("Delite") = False
                    InvalidDataRowList.Add(dRow)
                Next

            End If

            Return (InvalidDataRowList)
        End If

    End Function

End Class
End Namespace
