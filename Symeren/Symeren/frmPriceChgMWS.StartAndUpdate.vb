' Runs the form's price-optimization start and cancel cycle and refreshes FBA stock in the goods
' database. The start handler checks an emergency signal and a runtime limit, copies settings from
' Parameters into form fields, checks that the goods table has rows, then disables the controls
' and runs priceChgange on a background thread. It then polls the shared Done, cansel and
' isTokenError flags while pumping UI messages, so the cancel button works only by setting flags
' that loop reads. The FBA refresh fetches inventory supplies changed since the last recorded
' update and reconciles each one with the goods rows that share its SKU.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports VBReport.Document
Imports System.Collections.Concurrent

Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

#Region "パラメータ"
#End Region

    ''' <summary>
    ''' Copies each price-change setting from the shared Parameters object into this form's fields;
    ''' btnStart_Click calls it before the worker starts, so later edits to Parameters do not reach
    ''' the running pass through these fields.
    ''' </summary>
    Public Sub GetParametersForPriceChange()
        Version = Parameters.Version
        isLowRating = Parameters.isLowRating                        '〇自己発送の場合仕入れ単価が安い商品を“取得する”
        LowRatingLimit = Parameters.LowRatingLimit                  '評価件数回数
        isHighUnderLimitNoIgnore = Parameters.isHighUnderLimitNoIgnore    '〇利益率が上限・下限を超えた場合、アマゾンカート価格を適用
        isCartNotPriceChange = Parameters.isCartNotPriceChange      '〇出品価格がすでにカート価格なら速度優先では価格変更しない
        isSinpinNotPriceChange = Parameters.isSinpinNotPriceChange  '〇☆新品・中古Bランク以上が一点でもある場合は、速度優先価格変更しない
        isHoboSinpinNotPriceChange = Parameters.isHoboSinpinNotPriceChange    '〇ほぼ新品の場合、新品・中古Bランク以上が一点でもある場合は、価格変更しない
        isBigShop = Parameters.isBigShop                               '〇「大手、女性向け」アマゾン在庫があっても価格変更する（一部データでアマゾン在庫を無視する）
        HightEvaluationLimit = Parameters.HightEvaluationLimit      '評価件数回数（アマゾン在庫を無視する件数）
        isFBAOnly = Parameters.isFBAOnly
        isNotFBAOnly = Parameters.isNotFBAOnly                      '全てFBA出品の場合、10%以下の出品者がいたらFBA以外に変更する
        NotFBAOnly = Parameters.NotFBAOnly
        isRemoveUsed = Parameters.isRemoveUsed                      '〇登録されている下限値を 中古の場合も適用

        isAmazonCartYen = Parameters.isAmazonCartYen                '〇アマゾンカート価格との差額が円以内の場合下限〇円として扱う
        AmazonCartYen = Parameters.AmazonCartYen
        isAmazonCartPercent = Parameters.isAmazonCartPercent        '〇アマゾンカート価格との差額が %以内の場合下限 % 円として扱う
        AmazonCartPercent = Parameters.AmazonCartPercent

        isNewCartYen = Parameters.isNewCartYen                      '〇在庫が業者1のみの場合（新品限定）アマゾンカート価格との差額が〇〇円以内価格を参考にさせない
        NewCartYen = Parameters.NewCartYen
        isNewCartPercent = Parameters.isNewCartPercent              '〇在庫が業者1のみの場合（新品限定）アマゾンカート価格との差額が〇〇%以内価格を参考にさせない
        NewCartPercent = Parameters.NewCartPercent

        isUsedCartYen = Parameters.isUsedCartYen                    '〇在庫が業者1のみの場合（中古限定）アマゾンカート価格との差額が〇〇円以内価格を参考にさせない
        UsedCartYen = Parameters.UsedCartYen
        isUsedCartPercent = Parameters.isUsedCartPercent            '〇在庫が業者1のみの場合（中古限定）アマゾンカート価格との差額が〇〇%以内価格を参考にさせない
        UsedCartPercent = Parameters.UsedCartPercent

        isUnderPriceSiire = Parameters.isUnderPriceSiire             '〇アマ在庫が下限を下回る場合でも価格変更する(一部データドシリーズアマ在庫下限を無視する)
        UnderPriceSiire = Parameters.UnderPriceSiire                 'アマゾン在庫の仕入れ値
        isFBALowPrice = Parameters.isFBALowPrice                      '〇FBAアマ在庫と市場低価格と値段が同じであれば、FBAではトレンドプライス価格でよい。
        FBALowPrice = Parameters.FBALowPrice                          'FBAアマ在庫と市場低価格が高い場合、FBAのトレンド価格で適用

        isKaYen = Parameters.isKaYen
        KaYen = Parameters.KaYen
        KaPercent = Parameters.KaPercent
        NewCompare = Parameters.NewCompare
        isUpConditionOnly = Parameters.isUpConditionOnly
        UpConditionOnlyPercent = Parameters.UpConditionOnlyPercent
        isDownConditionOnly = Parameters.isDownConditionOnly
        BoosterLevel = Parameters.BoosterLevel
        AmazonIgnore = Parameters.AmazonIgnore
        MarketLowPrice = Parameters.MarketPlacePrimeLowPrice
        MarketPlacePrimeShipGroup = Parameters.MarketPlacePrimeShipGroup

    End Sub


    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        ' Resets the run start time and the token-error state, so a token error left from an
        ' earlier run does not end this run's polling loop at once.
        PriceChgStartTime = Now
        TokenErrorCount = 0
        isTokenError = False
        '---------緊急停止フラグ---------
        If getEmergencySignal() Then
            setCtrl(Cursors.WaitCursor, Me.Cursor)
            ' Holds a wait cursor for 10 seconds, then drops the references to the related forms
            ' and exits the application.
            Threading.Thread.Sleep(10000)
            setCtrl(Cursors.Default, Me.Cursor)

            '価格更新フォームを破棄し、更新データ取得フォームを表示
            MainFrm.PriceChgFrm = Nothing

            MainFrm.FBADataConvertFrm = Nothing

            MainFrm.RestorePriceFrm = Nothing

            Application.Exit()
            Return
        End If
        '一旦ToolTipをクリア
        ToolTip1.SetToolTip(Me.DataGrid1, "")
        '開始
        If Now.Subtract(StartTime) >= New System.TimeSpan(7, 12, 0, 0) AndAlso isNewVersion Then
            RaiseEvent Message("起動から１週間経過したので終了します。")

            SaitekikaTimer.Enabled = False
            RemoteTimer.Enabled = False
            MsgBox(getName() & "を起動して１週間以上経過しましたので、" & vbCrLf & "　" & getName() & "を終了します。", MsgBoxStyle.Critical, "警告メッセージ")
            End
        End If
        Me.isSendOpeLog = False
        NowDate_bak = Now
        ' The backup folder is named from the short date with slashes removed, e.g. a date shown
        ' as yyyy/MM/dd becomes yyyyMMdd.
        If IO.Directory.Exists(SymerenFolder & "\BackUp\" & NowDate_bak.ToShortDateString.Replace("/", "")) = False Then
            IO.Directory.CreateDirectory(SymerenFolder & "\BackUp\" & NowDate_bak.ToShortDateString.Replace("/", ""))
        End If

        Try
            GetParametersForPriceChange()

            Dim rrr As DataSet
            ' A null result, as when the read fails, is treated like a count of zero, so the run
            ' stops with the "no goods" message.
            rrr = ReadDB("SELECT COUNT(*) FROM goods", "goods")

            Dim goodscntnashi As Boolean
            If Not rrr Is Nothing Then
                If rrr.Tables(0).Rows(0).Item(0) = 0 Then
                    goodscntnashi = True
                Else
                    goodscntnashi = False
                End If
            Else
                goodscntnashi = True
            End If

            If goodscntnashi Then
                MsgBox("商品が一件も見つかりません。" & vbCrLf &
                       "まずは、操作マニュアルを参考にデータ取り込みを行ってください" & vbCrLf &
                       "操作マニュアルは、ヘルプ→操作マニュアルから開けます。", MsgBoxStyle.Critical, "確認メッセージ")
                Exit Sub
            End If

            setCtrl("価格最適化中・・・", lblProcess)
            ' Runs started remotely also report order status 5; both branches mark the PC as
            ' running.
            If RemoteProgram.Contains("PRICECHANGE") Then
                RaiseEvent Message("価格最適化を開始しました(リモコン)。")

                PutRemotePCStatus("PC:Run")
                '月レントPC_BusyOpeN
                PutRemoteOrderStatus(5)
            Else
                RaiseEvent Message("価格最適化を開始しました。")

                PutRemotePCStatus("PC:Run")
            End If

            ' Previous tables are cleared before createDataSet builds fresh ones for this run.
            ClearDataSetTable()
            'DataGridを一旦クリア
            setCtrl(Nothing, DataGrid1.TableStyles)
            setCtrl(False, btnStart)                    '開始ボタンをオフ
            setCtrl(False, btnExcell)                   'Excellボタンをオフ
            setCtrl(False, btnUpLoad)                   'アップロードボタンをオフ
            setCtrl(True, btnCansel)                    'キャンセルボタンをオン
            setCtrl(False, btnAllDelite)                '一括削除ボタンをオフ
            setCtrl("Disabled", chkFbaUpdate)           'FBA更新チェックボックスをオフ
            LimitBtnOff()
            isStart = True

            setCtrl(Cursors.WaitCursor, Me.Cursor)

            createDataSet()
            'データセット、DB更新をおこなう別スレッド

            Done = False

            ' Done must be False before the worker starts, because the loop below ends only when
            ' the worker sets it to True or a cancel or token error arrives.
            t = New Threading.Thread(AddressOf priceChgange)
            t.Name = "PriceChange"
            t.Start()

            Threading.Thread.Sleep(500)

            ' Polls every 100 ms and calls DoEvents so the cancel button's handler can run on this
            ' UI thread; on cancel or token error the worker is aborted and cansel is reset for
            ' the next run.
            While Done = False
                Threading.Thread.Sleep(100)
                Application.DoEvents()
                If cansel Or isTokenError Then
                    TokenErrorCount = 0
                    cansel = False
                    isStart = False
                    t.Abort()
                    setCtrl(False, chkAutoUpload)                             '自動アップロードチェックボックス
                    setCtrl("Enabled", chkFbaUpdate)                          'FBA更新チェックボックスをオン
                    Application.DoEvents()
                    Exit While
                End If
            End While

            ' The refresh-token notice is appended to this PasswordID's Password row only if a
            ' LIKE search does not find it already there, so repeated token errors do not stack
            ' copies; a negative write result is logged.
            If isTokenError Then
                Try
                    setCtrl("最適化一時中断（トークンエラー）・・・", lblProcess)
                    MsgBox("トークンエラーにより最適化を中断しました。", MsgBoxStyle.Critical, "確認メッセージ")
                    Dim sql As String = "SELECT * FROM Password WHERE PasswordID='" & Replace(CStr(Parameters.PasswordID), "'", "''") & "' and [Message] like '%リフレッシュトークンの有効期限切れ、またはAmazon障害の可能性があります。リフレッシュトークンの再取得は、せど楽通信「せど楽MK-Ⅱ、Proリフレッシュトークン再取得について」を参考にご対応ください。Amazon障害の可能性がある場合は、しばらくしてからお試しください。%'"
                    Dim tableName As String = "Password"
                    Dim reader As System.Data.DataSet =
                        ReadDBRam(sql, tableName)
                    If reader Is Nothing OrElse reader.Tables(tableName).Rows.Count <= 0 Then
                        If WriteDBRam(
                                "UPDATE Password SET [Message] = [Message] + ';リフレッシュトークンの有効期限切れ、またはAmazon障害の可能性があります。リフレッシュトークンの再取得は、せど楽通信「せど楽MK-Ⅱ、Proリフレッシュトークン再取得について」を参考にご対応ください。Amazon障害の可能性がある場合は、しばらくしてからお試しください。' WHERE PasswordID='" &
                                Replace(CStr(Parameters.PasswordID), "'", "''") & "'") < 0 Then
                            ErrorLog("トークン切れ対策：ラムメッセージ記入に失敗しました。", False)
                        End If
                    End If
                Catch ex As Exception
                    ErrorHandler.ProcessError(ex, String.Empty, MethodBase.GetCurrentMethod().Name & "トークン切れ対策：ラムメッセージ記入失敗")
                End Try

                RaiseEvent Message("価格最適化を中断しました。")

            End If

        Catch ex As Exception
            ' Any failure in the run is shown and logged; the Finally block restores the cursor on
            ' every path, including the early Exit Sub when no goods exist.
            MsgBox(ex.ToString)

            ErrorLog(ex.ToString, False)
        Finally
            setCtrl(Cursors.Default, Me.Cursor)
        End Try

    End Sub

    ''' <summary>
    ''' Empties the columns and rows of dtTbl and seqDtTbl through setCtrl and drops both
    ''' references; dtSet is kept, and only its tables and data are cleared.
    ''' </summary>
    Private Sub ClearDataSetTable()
        If Not dtTbl Is Nothing Then
            If Not dtTbl.Columns Is Nothing Then
                setCtrl(Nothing, dtTbl.Columns)
            End If

            If Not dtTbl.Rows Is Nothing Then
                setCtrl(Nothing, dtTbl.Rows)
            End If
            dtTbl = Nothing
        End If

        If Not seqDtTbl Is Nothing Then
            If Not seqDtTbl.Columns Is Nothing Then
                setCtrl(Nothing, seqDtTbl.Columns)
            End If
            If Not seqDtTbl.Rows Is Nothing Then
                setCtrl(Nothing, seqDtTbl.Rows)
            End If
            seqDtTbl = Nothing
        End If

        If Not dtSet Is Nothing Then
            If Not dtSet.Tables Is Nothing Then
                setCtrl(Nothing, dtSet.Tables)
            End If
            dtSet.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Only sets the flags; the worker is aborted by the polling loop in btnStart_Click, so a click
    ''' with no run active just reports the Stop status.
    ''' </summary>
    Private Sub btnCansel_Click(sender As Object, e As EventArgs) Handles btnCansel.Click
        Try
            cansel = True
            isStart = False
            PutRemotePCStatus("PC:Stop")

            RaiseEvent Message("価格最適化をキャンセルします。")

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps UpdateFBAData so no exception leaves it; messages about a missing eligible account or
    ''' denied access become a no-permission notice, and any other error is also written to the
    ''' operation log.
    ''' </summary>
    Private Sub FBA_InventryMWS_Update()
        Try
            UpdateFBAData()

        Catch ex As Exception
            Dim fbaInventryUpdateFailedString As String = ""

            If ex.Message.Contains("The seller does not have an eligible Amazon account to call Amazon MWS") Then
                fbaInventryUpdateFailedString = "MWSへの接続権利がありません。"
            ElseIf ex.Message.Contains("Access denied") Then
                fbaInventryUpdateFailedString = "MWSへの接続権利がありません。"
            ElseIf ex.Message.Contains("is denied") Then
                fbaInventryUpdateFailedString = "MWSへの接続権利がありません。"
            Else
                fbaInventryUpdateFailedString = "FBAデータ更新エラー！"
                MainFrm.OperationLog(fbaInventryUpdateFailedString & ":" & ex.Message)
            End If

            ErrorLog(ex.ToString, False)
            RaiseEvent Message(fbaInventryUpdateFailedString)

        End Try

    End Sub

    ''' <summary>
    ''' Fetches FBA supplies through SP-API or MWS depending on SpApiOAuthFlag, applies each to the
    ''' goods table, then records the new update time.
    ''' </summary>
    Private Sub UpdateFBAData()

        setCtrl("FBAデータ更新 FBAデータ取得中…", Me)
        setCtrl(1, ProgressBar1)

        Call ErrorLog("FBAデータ更新 FBAデータ取得中…", True)
        ' Captured before the fetch but saved only after every member is processed; if an
        ' exception stops the loop, the stored time is unchanged and the next run covers the same
        ' window again.
        Dim nowTime As DateTime = Now

        Application.DoEvents()

        ' Starts three days before the last recorded update so the windows overlap; if that point
        ' is more than 18 months back, only the last 10 days are requested.
        Dim fromTime As DateTime = Parameters.FBA_MWSUpdateTimePriceChange.AddDays(-3)

        If fromTime.CompareTo(DateTime.Now.AddMonths(-18)) < 0 Then
            fromTime = DateTime.Now.AddDays(-10)
        End If

        Dim members As List(Of FBAInventorySupply)
        If SpApiOAuthFlag Then
            members = UtilAzure.ExcuteGetFBAInventoryListSPApi(fromTime)
        Else
            members = UtilAzure.ExcuteGetFBAInventoryListMwsApi(fromTime)
        End If
        setCtrl("FBAデータ更新中…", Me)
        setCtrl(2, ProgressBar1)
        Application.DoEvents()
        Dim i As Integer = 0
        For Each member As FBAInventorySupply In members
            UpdateGoods(member)
            i += 1
        Next

        ' 更新日を更新する
        Parameters.FBA_MWSUpdateTimePriceChange = nowTime

        Call ErrorLog("UpdateFBAData() end.", True)
    End Sub

    ''' <summary>
    ''' Reconciles one FBA supply record with the goods rows for its SKU; a SKU with no rows is
    ''' ignored.
    ''' </summary>
    Private Sub UpdateGoods(ByVal member As FBAInventorySupply)

        Dim goodsSoldOut As Goods = Nothing
        Dim stockGoods As Goods = Nothing

        Dim goodsList As List(Of Goods) = DataBase.dbGoods.getGoodsListBySKU(member.SellerSKU)
        ' Rows are split by quantity; if several rows share a state, the last one in the list is
        ' the one used.
        For Each goodsData In goodsList
            If goodsData.Quantity > 0 Then
                stockGoods = goodsData
            Else
                goodsSoldOut = goodsData
            End If
        Next

        ' With stock on hand, the stocked row is updated; failing that, a sold-out row with a
        ' positive sales price is kept and a clone carrying the FBA data is added as a new row,
        ' while a sold-out row without a price is updated in place.
        If member.InStockSupplyQuantity > 0 Then
            If goodsList.Count <> 0 Then
                If stockGoods IsNot Nothing Then
                    member.SetFBADataByWMW(stockGoods, True)
                    ' 　ここでDB更新(在庫が0以上の場合はDB登録)
                    DataBase.dbGoods.UpdateGoods(stockGoods)
                Else
                    If goodsSoldOut IsNot Nothing Then
                        If goodsSoldOut.SalesPrice > 0 Then
                            Dim soldOutGoodsClone = goodsSoldOut.clone(False)
                            member.SetFBADataByWMW(soldOutGoodsClone, True)
                            soldOutGoodsClone.addDB()
                        Else
                            member.SetFBADataByWMW(goodsSoldOut, True)
                            ''在庫切れから在庫ありへ変わった場合のみ
                            DataBase.dbGoods.UpdateGoods(goodsSoldOut)
                        End If
                    End If
                End If
            End If
        Else
            ' With no FBA stock, only a stocked row marked as FBA is updated; a non-FBA stocked
            ' row or a sold-out row is left as it is.
            If goodsList.Count <> 0 Then
                If stockGoods IsNot Nothing Then
                    If stockGoods.isFBA = True Then
                        member.SetFBADataByWMW(stockGoods, True)
                        ' 　ここでDB更新(在庫が0以上の場合はDB登録)
                        DataBase.dbGoods.UpdateGoods(stockGoods)
                    Else
                        '' FBAじゃなかったときは何もしない
                    End If
                Else
                    '' 在庫切れからの追加
                End If
            End If
        End If

    End Sub

End Class
End Namespace
