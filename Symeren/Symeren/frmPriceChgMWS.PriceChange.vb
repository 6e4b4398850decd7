' Runs one price-optimization pass over in-stock goods and fills the form's result table with the
' outcome. It picks goods IDs from the database, filtered by the optional 1000-item division
' marker or the per-item skip counter. It then fetches market data in batches of 20, has
' PriceChange compute a new price, and clamps that price to the configured floors. Each result
' becomes a row in dtTbl; rows are uploaded every 2800 items when successive upload is on. The
' pass ends with summary messages and by starting BackgroundWorker1. Every control update goes
' through setCtrl.
Imports System.Collections.Concurrent
Imports Symeren.DataBase
Imports Symeren.PriceChange

Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Done is set True on both exits: the early exit when no goods qualify and the normal end.
    ''' Only the normal end uploads the remainder and starts BackgroundWorker1.
    ''' </summary>
    Private Sub priceChgange()
        UtilSymeren.ErrorLog("priceChgange() start.", True)
        'FBA在庫更新
        If chkFbaUpdate.Checked AndAlso LimitFullfillmentType <> 1 Then
            UtilSymeren.ErrorLog("FBA在庫更新 start.", True)
            FBA_InventryMWS_Update()
            ' Fills the progress bar after the FBA step; it is rescaled for the pricing loop
            ' further down.
            setCtrl(ProgressBar1.Maximum, ProgressBar1)
        End If

        Dim PriceChange As New PriceChange.PriceChange
        'SKUリスト取得
        Dim SKUList As New List(Of Integer)
        Dim sql As String
        Dim sqlLimit As String = strLimit

        If chkDivision.Checked Then
            ' The division filter is put in front of strLimit for this run only, so that only rows
            ' still marked division:0 are read and strLimit keeps the user's filter.
            sqlLimit = " and goods.Yobi like '%division:0%'" & strLimit
        End If

        ' With chkkasaijo checked, goods flagged NotPriceChange are excluded at query time.
        ' Otherwise they are still read and PriceChange decides for them.
        If chkkasaijo.Checked Then
            sql = "SELECT GoodsId, yobi" & " FROM goods WHERE goods.Quantity>0 and goods.NotPriceChange=0" & sqlLimit
        Else
            sql = "SELECT GoodsId, yobi" & " FROM goods WHERE goods.Quantity>0" & sqlLimit

        End If

        Dim ds As DataSet = UtilSymeren.ReadDB(sql, "goods")

        ' Becomes True inside the batch loop once the batch containing the last SKU starts.
        isPriceChangeFinish = False
        Dim divCount As Integer = 0

        ' In division mode each goods row carries "division:0" (not yet taken) or "division:1"
        ' (taken) in yobi. Each run takes up to 1000 rows still at 0.
        If chkDivision.Checked Then
            '1000件分割の場合、デフォルトは0、取得するときには１

            '初期化
            If ds Is Nothing Then
                ' Keeps the filtered query so it can be re-run once every marker has been reset to
                ' 0.
                Dim selectSql As String = sql
                ' The reset reads every in-stock row, without the user filter or the
                ' NotPriceChange filter, so the whole stock starts a new cycle.
                sql = "SELECT GoodsId, yobi" & " FROM goods WHERE goods.Quantity>0"
                ds = UtilSymeren.ReadDB(sql, "goods")
                If ds IsNot Nothing Then
                    For Each dr As DataRow In ds.Tables(0).Rows
                        Dim cYobi As String = dr(1)
                        ' Rows that never had a marker get "division:0" appended on its own line.
                        ' Rows already taken are flipped back from 1 to 0.
                        If Not cYobi.Contains("division:") Then
                            cYobi += "division:0" & vbCrLf
                        End If
                        cYobi = cYobi.Replace("division:1", "division:0")
                        ' Single quotes are doubled so the yobi text stays a valid SQL string
                        ' literal.
                        sql = "UPDATE goods SET yobi='" & cYobi.Replace("'", "''") & "' WHERE GoodsID=" & dr(0)
                        UtilSymeren.WriteDB(sql)
                        divCount += 1
                        ' The label is refreshed every 100 rows rather than on each row; for
                        ' example 250 rows give updates at 100 and 200.
                        If divCount Mod 100 = 0 Then
                            setCtrl("1000件分割処理初期化中（" & divCount & "/" & ds.Tables(0).Rows.Count & "）", lblProcess)
                        End If
                    Next
                End If
                ' Re-runs the original filtered select, which can now match rows because their
                ' markers were reset.
                ds = UtilSymeren.ReadDB(selectSql, "goods")
                UtilSymeren.ErrorLog("priceChgange() 分割処理時の最適化終了時の初期化処理 end.", True)
            End If

            If ds IsNot Nothing Then
                setCtrl("1000件分割分　取得中", lblProcess)
                divCount = 0
                ' Each selected ID is added to SKUList and its marker is set to 1 at once. A later
                ' run therefore continues with the rows not yet taken.
                For Each dr As DataRow In ds.Tables(0).Rows
                    SKUList.Add(dr(0))

                    Dim cYobi As String = dr(1)
                    cYobi = cYobi.Replace("division:0", "division:1")
                    sql = "UPDATE goods SET yobi='" & cYobi.Replace("'", "''") & "' WHERE GoodsID=" & dr(0)
                    UtilSymeren.WriteDB(sql)
                    divCount += 1
                    If divCount Mod 100 = 0 Then
                        setCtrl("1000件分割分　取得中（" & divCount & "/" & ds.Tables(0).Rows.Count & "）", lblProcess)
                    End If

                    ' divCount is checked after it is incremented, so exactly 1000 rows are taken
                    ' and marked when more are available.
                    If divCount >= 1000 Then Exit For
                Next
                UtilSymeren.ErrorLog("priceChgange() 1000件分割分　取得 End.", True)
            End If
        Else
            If ds IsNot Nothing Then
                Dim cntBoost As Integer = 0
                Dim cntTarget As Integer = 0
                For Each dr As DataRow In ds.Tables(0).Rows
                    '最適化回数優先
                    If Not OptimizationTimesHT.ContainsKey(dr(0)) Then
                        OptimizationTimesHT(dr(0)) = 0
                    End If

                    ' An ID with a nonzero counter is skipped and its counter is decremented. A
                    ' counter of 2 gives two skipped runs, then inclusion on the third.
                    If OptimizationTimesHT(dr(0)) = 0 Then
                        SKUList.Add(dr(0))
                        cntTarget += 1
                    Else
                        OptimizationTimesHT(dr(0)) -= 1
                        cntBoost += 1
                    End If
                Next

                ' The boost message is raised only when BoosterLevel is above zero and at least
                ' one item was skipped.
                If BoosterLevel > 0 AndAlso cntBoost > 0 Then
                    RaiseEvent Message("ブースト設定により" & cntBoost.ToString & "件を対象外、" & cntTarget & "件を対象として価格最適化します。")

                End If
                UtilSymeren.ErrorLog("priceChgange() ブーストXXXXX End.", True)
            End If
        End If

        setCtrl("価格最適化中・・・", lblProcess)
        UtilSymeren.ErrorLog("priceChgange() set 価格最適化中・・・", True)

        Dim OtherSellerList As New List(Of OtherSeller)

        ' Nothing qualified, so the method ends here without building a result table or starting
        ' the background worker.
        If SKUList.Count = 0 Then
            Done = True
            UtilSymeren.ErrorLog("在庫有り商品無しのため終了。", True)
            Exit Sub
        End If

        Dim tmpList As New List(Of Integer)
        Dim SKUList_PerTwenty As New List(Of List(Of Integer))
        Dim Message_1 As String
        Dim Message_2 As String
        Dim i As Integer
        ' Splits SKUList into lists of at most 20, preserving order. For example, 45 IDs become
        ' batches of 20, 20 and 5.
        For i = 0 To SKUList.Count - 1
            tmpList.Add(SKUList(i))
            If tmpList.Count = 20 Then
                SKUList_PerTwenty.Add(tmpList)
                tmpList = New List(Of Integer)
            End If
        Next
        If tmpList.Count > 0 Then
            SKUList_PerTwenty.Add(tmpList)
        End If

        ProgressBar1.Minimum = 0
        ' The bar's maximum is the SKU count plus 5% of it plus 30. For 100 SKUs that is 100 + 35
        ' = 135. Each batch then sets the value to processCount + 30.
        Dim setVlue As Double = SKUList.Count * 0.05 + 30
        setCtrl(SKUList.Count + setVlue, ProgressBar1)
        Application.DoEvents()
        Dim iCount As Integer = 0
        Dim processCount As Integer
        Dim seqCount As Integer
        Dim totalSalesOld As Double
        Dim totalSalesNew As Double
        Dim totalQuantity As Double
        Dim chgCount As Integer
        Dim GoodsRegist As GoodsRegist

        AllUploadCount = 0
        UtilSymeren.ErrorLog("priceChgange() TwentyGoodsList.Count:" & SKUList_PerTwenty.Count.ToString(), True)

        For Each SKUList_Per20 As List(Of Integer) In SKUList_PerTwenty
            processCount += SKUList_Per20.Count
            setCtrl(processCount & " / " & SKUList.Count, Me)
            setCtrl(processCount + 30, ProgressBar1)
            If processCount >= SKUList.Count Then isPriceChangeFinish = True

            ' An exception anywhere in a batch is logged and the loop moves on to the next batch.
            Try
                Dim GoodsInfoList As List(Of GoodsInfo) = Symeren.GoodsInfo.MWSgetGoodsInfosForSaitekika(SKUList_Per20)

                ' An empty batch result triggers a fallback that fetches each SKU separately.
                If GoodsInfoList.Count = 0 Then
                    ' まとめとってこれなかったからアイテム別に取ってくる
                    Dim SKUList_OneByOne As List(Of Integer) = SKUList_Per20
                    Dim gips As New ConcurrentBag(Of GoodsInfo)
                    Dim tasks As New List(Of Task)
                    For Each sku In SKUList_OneByOne
                        ' A new single-item list is built in each iteration, so each task's lambda
                        ' captures its own SKU.
                        Dim SKUs As New List(Of Integer)
                        SKUs.Add(sku)

                        ' The tasks run concurrently and add to a ConcurrentBag. The resulting
                        ' list is therefore in no particular order.
                        tasks.Add(Task.Run(Sub()
                                               Dim infos As List(Of GoodsInfo) = GoodsInfo.MWSgetGoodsInfosForSaitekika(SKUs)
                                               For Each gi As GoodsInfo In infos
                                                   gips.Add(gi)
                                               Next
                                           End Sub))
                    Next

                    ' Blocks until every per-item fetch has finished, before the results are read.
                    Task.WhenAll(tasks).Wait()

                    GoodsInfoList = gips.ToList

                End If

                For Each GoodsInfo As GoodsInfo In GoodsInfoList
                    '対象期限内にエラーだったものについては出品数を0とする
                    Try
                        ' When fetching the item's market data failed, the item is not priced. Its
                        ' quantity is set to 0 and saved, but only when it was exhibited more than
                        ' three days ago.
                        If GoodsInfo.GoodsOtherSeller.isGetError Then
                            Dim msg As String = "価格最適化でClientError(出品数０に書換え) "

                            If GoodsInfo.GoodsRegist IsNot Nothing Then
                                msg += "ASIN:" & GoodsInfo.GoodsRegist.ProductId & " SKU:" & GoodsInfo.GoodsRegist.SKU
                            End If

                            If GoodsInfo.objGoods IsNot Nothing Then
                                If GoodsInfo.objGoods.ExhibitDate < Now.AddDays(-3) Then
                                    UtilSymeren.ErrorLog(msg)
                                    GoodsInfo.objGoods.Quantity = 0
                                    dbGoods.UpdateGoods(GoodsInfo.objGoods)
                                End If
                            End If

                        Else
                            'GoodsInfoはnullにならないはず。
                            Dim GoodsInfoA_ As GoodsInfo = GoodsInfo
                            Dim oGoods As Goods = GoodsInfo.objGoods
                            Dim GoodsOutline As GoodsOutline = GoodsInfo.GoodsOutline
                            Dim GoodsOtherSeller As GoodsOtherSeller = GoodsInfo.GoodsOtherSeller
                            ' GoodsRegist is assigned only on this branch. The per-item error
                            ' message below therefore names whichever item last reached this line.
                            GoodsRegist = GoodsInfo.GoodsRegist

                            Dim row As DataRow = dtTbl.NewRow()
                            row("goods") = oGoods
                            row("title") = oGoods.Title
                            row("Product-id") = GoodsRegist.ProductId
                            row("SKU") = GoodsRegist.SKU
                            row("condition") = getCondition(oGoods)
                            ' A sales rank of -1 or 0 is shown as 5000000, so rankless items sort
                            ' as lowest ranked. A rank of 1234 is stored as "1234".
                            row("ranking") = IIf(GoodsOtherSeller.SalesRank1 = -1 Or GoodsOtherSeller.SalesRank1 = 0, 5000000, CStr(GoodsOtherSeller.SalesRank1))
                            row("quantity") = GoodsRegist.Quantity
                            row("anyquantity") = GoodsOtherSeller.AnyQuantity
                            If GoodsRegist.HighPrice > 0 Then
                                row("HighPrice") = GoodsRegist.HighPrice
                            Else
                                row("HighPrice") = 0
                            End If
                            If GoodsRegist.LowPrice > 0 Then
                                row("LowPrice") = GoodsRegist.LowPrice
                            Else
                                row("LowPrice") = 0
                            End If
                            row("SiirePrice") = GoodsRegist.PurchasePrice
                            row("Delite") = False

                            ' The first five competing offers fill cond1..cond5 and price1..price5
                            ' as "price+shipping" followed by the point text. Missing slots are
                            ' left blank.
                            If GoodsOtherSeller.OtherSellers.Count > 0 Then
                                row("cond1") = GoodsOtherSeller.OtherSellers(0).DispCondition4K
                                row("price1") = GoodsOtherSeller.OtherSellers(0).Price() & "+" & GoodsOtherSeller.OtherSellers(0).ShippingPrice & MwsResultClient.ShowAmazonPoint(GoodsOtherSeller.OtherSellers(0).AmazonPoint)
                            Else
                                row("cond1") = ""
                                row("price1") = ""
                            End If
                            If GoodsOtherSeller.OtherSellers.Count > 1 Then
                                row("cond2") = GoodsOtherSeller.OtherSellers(1).DispCondition4K
                                row("price2") = GoodsOtherSeller.OtherSellers(1).Price() & "+" & GoodsOtherSeller.OtherSellers(1).ShippingPrice & MwsResultClient.ShowAmazonPoint(GoodsOtherSeller.OtherSellers(1).AmazonPoint)

                            Else
                                row("cond2") = ""
                                row("price2") = ""
                            End If
                            If GoodsOtherSeller.OtherSellers.Count > 2 Then
                                row("cond3") = GoodsOtherSeller.OtherSellers(2).DispCondition4K
                                row("price3") = GoodsOtherSeller.OtherSellers(2).Price() & "+" & GoodsOtherSeller.OtherSellers(2).ShippingPrice & MwsResultClient.ShowAmazonPoint(GoodsOtherSeller.OtherSellers(2).AmazonPoint)

                            Else
                                row("cond3") = ""
                                row("price3") = ""
                            End If
                            If GoodsOtherSeller.OtherSellers.Count > 3 Then
                                row("cond4") = GoodsOtherSeller.OtherSellers(3).DispCondition4K
                                row("price4") = GoodsOtherSeller.OtherSellers(3).Price() & "+" & GoodsOtherSeller.OtherSellers(3).ShippingPrice & MwsResultClient.ShowAmazonPoint(GoodsOtherSeller.OtherSellers(3).AmazonPoint)

                            Else
                                row("cond4") = ""
                                row("price4") = ""
                            End If
                            If GoodsOtherSeller.OtherSellers.Count > 4 Then
                                row("cond5") = GoodsOtherSeller.OtherSellers(4).DispCondition4K
                                row("price5") = GoodsOtherSeller.OtherSellers(4).Price() & "+" & GoodsOtherSeller.OtherSellers(4).ShippingPrice & MwsResultClient.ShowAmazonPoint(GoodsOtherSeller.OtherSellers(4).AmazonPoint)

                            Else
                                row("cond5") = ""
                                row("price5") = ""
                            End If

                            '最適化
                            Dim PriceComent As PriceComment = PriceChange.PriceChange(GoodsInfoA_, "", Nothing)

                            If Not PriceComent.isNotPriceChange Then

                                ' Merchant-fulfilled items are raised to the marketplace-prime
                                ' floor when that applies to them, or else to the environment's
                                ' self-shipping floor.
                                If Not GoodsInfoA_.GoodsRegist.isFBA Then
                                    If getMarketPlacePrimeJudgment(oGoods, MarketPlacePrimeShipGroup) AndAlso MarketLowPrice > PriceComent.Price Then
                                        PriceComent.Price = MarketLowPrice
                                        oGoods.ProcRec5 = "マケプレ下限価格以下だったので、下限価格に価格最適化されました。" & vbCrLf
                                    ElseIf dbEnvironment.Environment.CPUnderPrice > PriceComent.Price Then
                                        PriceComent.Price = dbEnvironment.Environment.CPUnderPrice
                                        oGoods.ProcRec5 = "自己発送全体下限価格以下だったので、下限価格に価格最適化されました。" & vbCrLf
                                    End If
                                End If
                                ' FBA items are raised to FBALowPrice.
                                If GoodsInfoA_.GoodsRegist.isFBA Then
                                    If PriceComent.Price < FBALowPrice Then
                                        PriceComent.Price = FBALowPrice
                                        oGoods.ProcRec5 = "FBA全体下限価格以下だったので、下限価格に価格最適化されました。" & vbCrLf
                                    End If
                                End If

                                ' The item's own LowPrice is applied last, so it can lift the
                                ' price further. For example, 800 is raised to 1000 by FBALowPrice
                                ' and then to 1200 by a LowPrice of 1200, and ProcRec5 keeps only
                                ' the last message.
                                If GoodsInfoA_.GoodsRegist.LowPrice > 0 Then
                                    If PriceComent.Price < GoodsInfoA_.GoodsRegist.LowPrice Then
                                        PriceComent.Price = GoodsInfoA_.GoodsRegist.LowPrice
                                        oGoods.ProcRec5 = "個別最安値以下だったので、最安値に価格最適化されました。" & vbCrLf
                                    End If
                                End If
                            End If
                            row("shippingPrice") = UtilSymeren.getShippingPrice(GoodsInfoA_)
                            oGoods.ShippingPriceShow = row("shippingPrice")

                            ' A cart cell starts with "A" when Amazon holds the cart, then the
                            ' mark, then "price+shipping" and the points.
                            If GoodsOtherSeller.CartNew IsNot Nothing Then
                                row("NewCart") = IIf(GoodsOtherSeller.CartNew.isAmazon, "A", "") & GoodsInfoA_.GoodsOtherSeller.CartNewMark & GoodsOtherSeller.CartNew.Price & "+" & GoodsOtherSeller.CartNew.ShippingPrice & MwsResultClient.ShowAmazonPoint(GoodsOtherSeller.CartNew.AmazonPoint)
                            Else
                                row("NewCart") = ""
                            End If
                            If GoodsOtherSeller.CartUsed IsNot Nothing Then
                                row("UsedCart") = IIf(GoodsOtherSeller.CartUsed.isAmazon, "A", "") & GoodsInfoA_.GoodsOtherSeller.CartUsedMark & GoodsOtherSeller.CartUsed.Price & "+" & GoodsOtherSeller.CartUsed.ShippingPrice & MwsResultClient.ShowAmazonPoint(GoodsOtherSeller.CartUsed.AmazonPoint)
                            Else
                                row("UsedCart") = ""
                            End If

                            Dim price As Integer = PriceComent.Price
                            ' beforePrice is the price read from Amazon when it was fetched,
                            ' otherwise the registered CurrentPrice. diff is measured against it.
                            If GoodsInfoA_.objGoods IsNot Nothing AndAlso GoodsInfoA_.objGoods.isMyAmazonDataGet Then
                                row("beforePrice") = GoodsInfoA_.objGoods.myAmazonPrice
                            Else
                                row("beforePrice") = GoodsInfoA_.GoodsRegist.CurrentPrice
                            End If

                            row("NotPriceChange") = GoodsRegist.NotPriceChange

                            row("afterPrice") = price
                            row("diff") = price - row("beforePrice")
                            oGoods.PriceUpDate = GoodsRegist.PriceUpDate
                            ' Flags items whose ProcRec3 carries the long-term-storage phrase.
                            If oGoods.ProcRec3 IsNot Nothing AndAlso oGoods.ProcRec3.Contains("状況５の長期保存に該当します。") Then
                                row("Longterm") = "○"
                            Else
                                row("Longterm") = ""
                            End If

                            ' Processing records are saved for items over their limit. They are
                            ' also saved for two specific seller IDs whenever the price changes.
                            If oGoods.isLimitOver Then
                                SaveProcRec(row)
                            ElseIf (UtilSymeren.SellerID = "AEXAMPLESELLER1" Or UtilSymeren.SellerID = "AEXAMPLESELLER2") AndAlso row("diff") <> 0 Then
                                SaveProcRec(row)
                            End If

                            row("NoCompare") = oGoods.strNoCompare

                            dtTbl.Rows.Add(row)
                            ' AcceptChanges leaves the new row in the Unchanged state instead of
                            ' Added.
                            row.AcceptChanges()

                            ' Sales totals are weighted by the registered quantity, while
                            ' totalQuantity adds up oGoods.Quantity.
                            totalSalesOld += CDbl(row("beforePrice")) * GoodsRegist.Quantity
                            totalSalesNew += CDbl(price) * GoodsRegist.Quantity
                            totalQuantity += oGoods.Quantity
                            iCount += 1

                            ' chgCount compares against CurrentPrice, not beforePrice, and counts
                            ' units rather than items.
                            If price - GoodsRegist.CurrentPrice <> 0 Then
                                chgCount += GoodsRegist.Quantity
                            End If

                        End If
                    Catch exP As Exception
                        Dim msg As String = "価格最適化中にエラー発生" & vbCrLf
                        If GoodsRegist IsNot Nothing Then
                            msg += "対象ＡＳＩＮ＝（" & GoodsRegist.ProductId & "）" & vbCrLf
                        End If

                        UtilSymeren.ErrorLog(msg & exP.ToString)
                    End Try
                Next

                '無効なSKUリスト
                Dim lst1 As New List(Of Integer)
                Dim lst2 As New List(Of String)
                For Each GoodsInfo As GoodsInfo In GoodsInfoList
                    lst1.Add(GoodsInfo.objGoods.GoodsID)
                Next

                ' Set difference of requested IDs and returned IDs. For batch {5,6,7} with results
                ' for 5 and 7, the list holds 6.
                Dim iSKUList As List(Of Integer) = SKUList_Per20.Except(lst1).ToList  ' GoodsInfoListから取得できなかったアイテムが格納される


                For Each SKU_No As Integer In iSKUList
                    lst2.Add(dbGoods.getGoodsByID(SKU_No).SKU)
                Next

                ' Rows for the unreturned SKUs, built by ViewInvalidSKUDate, are appended to the
                ' same result table.
                If iSKUList.Count <> 0 Then
                    '無効なSKUリストを表示
                    Dim invalidSKUDate As List(Of DataRow) = ViewInvalidSKUDate(lst2)
                    If invalidSKUDate IsNot Nothing Then

                        For Each row As DataRow In invalidSKUDate
                            dtTbl.Rows.Add(row)
                        Next
                    End If
                End If

                '無効なSKUリストをセット
                invalidList.Clear()
                invalidList.AddRange(lst2)

                Application.DoEvents()

                If chkSuccessively.Checked Then
                    ' seqCount counts returned items, not requested SKUs. After 2800 have
                    ' accumulated the table is saved into seqDtTbl, uploaded and emptied.
                    seqCount += GoodsInfoList.Count
                    If seqCount >= 2800 Then
                        ' The first upload copies dtTbl's schema and rows. Later uploads merge
                        ' into that copy, so seqDtTbl keeps every uploaded row.
                        If seqDtTbl Is Nothing Then
                            seqDtTbl = dtTbl.Copy
                        Else
                            seqDtTbl.Merge(dtTbl)
                        End If

                        UpLoad(Me, False, False, dtTbl)
                        ' Re-enables the cancel button after each mid-run upload.
                        setCtrl(True, btnCansel)
                        dtTbl.Rows.Clear()
                        seqCount = 0
                    End If
                End If

            Catch ex As Exception
                UtilSymeren.ErrorLog(ex.ToString)
            End Try
        Next

        UtilSymeren.ErrorLog("priceChgange() loop end.", True)

        ' Uploads whatever is left below the 2800 threshold, using the same copy-or-merge step
        ' into seqDtTbl.
        If chkSuccessively.Checked Then
            If seqCount > 0 Then
                If seqDtTbl Is Nothing Then
                    seqDtTbl = dtTbl.Copy
                Else
                    seqDtTbl.Merge(dtTbl)
                End If

                UpLoad(Me, False, False, dtTbl)
                dtTbl.Rows.Clear()
                seqCount = 0
            End If
            UtilSymeren.ErrorLog("priceChgange() 逐次アップロード、あまりをアップロード end.", True)
        End If

        Dim iAveSalesOld As Integer
        Dim iAveSalesNew As Integer
        Dim AveChg As Integer
        ' The zero check avoids division by zero. CInt rounds, so 30000 over 7 units gives
        ' 4285.71, shown as 4286.
        If totalQuantity <> 0 Then
            iAveSalesOld = CInt(totalSalesOld / totalQuantity)
            iAveSalesNew = CInt(totalSalesNew / totalQuantity)
            AveChg = CInt((totalSalesNew - totalSalesOld) / totalQuantity)
        Else
            iAveSalesOld = 0
            iAveSalesNew = 0
            AveChg = 0
        End If

        ' "#,0" groups thousands and prints zero as "0", so zero totals or averages show as 0.
        Message_1 = "総アイテム数：" & iCount.ToString("#,0") & "点　総在庫数：" & totalQuantity.ToString("#,0") & "点　最適化前総価格：￥" & totalSalesOld.ToString("#,0") & "　最適化前平均単価：￥" & iAveSalesOld.ToString("#,0") & "　最適化後総価格：￥" & totalSalesNew.ToString("#,0") & "　最適化後平均単価：￥" & iAveSalesNew.ToString("#,0") & vbCrLf &
            "総最適化数：" & chgCount.ToString("#,0") & "点　最適化総金額：￥" & IIf(totalSalesNew - totalSalesOld > 0, "+" & (totalSalesNew - totalSalesOld).ToString("#,0"), (totalSalesNew - totalSalesOld).ToString("#,0")) & "　最適化平均金額：￥" & IIf(AveChg > 0, "+" & AveChg.ToString("#,0"), AveChg.ToString("#,0"))

        setCtrl(Message_1, lblInfo)

        setCtrl(ProgressBar1.Maximum, ProgressBar1)

        setCtrl(processCount & " / " & SKUList.Count & "　　価格最適化　－　結果一覧　－", Me)

        ' "#,#" prints zero as an empty string. SKUList.Count is nonzero here, and a zero chgCount
        ' takes the literal "0点" branch.
        Message_2 = SKUList.Count.ToString("#,#") & "点を価格最適化し、 "
        If chgCount > 0 Then
            Message_2 &= chgCount.ToString("#,#") & "点の価格を変更しました。"
        Else
            Message_2 &= "0点の価格を変更しました。"
        End If

        RaiseEvent Message(Message_2)
        UtilSymeren.ErrorLog("priceChgange() LastMsg:" & Message_2, True)

        ' The background worker starts only after the table is complete and any remainder has been
        ' uploaded.
        BackgroundWorker1.RunWorkerAsync()
        UtilSymeren.ErrorLog("priceChgange() BackgroundWorker1.RunWorkerAsync() start.", True)

        Done = True
        UtilSymeren.ErrorLog("priceChgange() end.", True)

    End Sub

    ''' <summary>
    ''' Invoke runs SetText on the thread that owns the form and waits for it to return. Each update
    ''' is therefore applied before the caller continues.
    ''' </summary>
    Private Sub setCtrl(ByVal obj As Object, ByVal Ctrl As Object)
        Dim d As New setTextCallback(AddressOf SetText)
        Me.Invoke(d, New Object() {obj, Ctrl})
    End Sub

End Class

End Namespace
