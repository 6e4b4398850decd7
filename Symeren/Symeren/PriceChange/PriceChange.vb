' Decides a price for one listing by comparing it with competing offers, and writes into five text
' fields on the goods record why each offer was dropped and how the price was reached. PriceChange
' is the entry point. It picks a starting price, sets cart marks and returns early for failed
' lookups and opted-out items. It then narrows a private copy of the offer list through exclusion
' passes: collector, stock, Amazon, self, extreme prices, condition, rating, beginner, large shop
' and FBA. The sorted survivors go to setStatePrice, which picks one pricing state and uses
' setPriceState2, setPriceState3 and getOffPrice; PriceChange then applies cart rules, floors and
' ceilings. Helpers read instance fields left by earlier steps, and some fields carry their values
' into the next call.
Imports Symeren.DataBase.dbEnvironment
Imports System.Web
Imports VBReport.Document
Imports VBReport.Forms
Imports Symeren.SellerReport
Imports System.Runtime.InteropServices
Imports Symeren.DataBase
Imports Symeren.CoreComponent.SystemAssistant
Namespace Symeren.PriceChange
''' <summary>
''' Keeps the working state of a pricing run in instance fields, so the helpers below read what
''' earlier steps of PriceChange left there; runs on one instance must not overlap.
''' </summary>
Public Class PriceChange
    ''' <summary>
    ''' Whether the isAmazon offer counts as in stock. It starts True and is decided by StockMWS or
    ''' Stock during PriceChange, before anything reads it; when PriceChange returns early it keeps
    ''' the previous run's value.
    ''' </summary>
    Private isAmazonStock As Boolean = True
    ''' <summary>
    ''' Working copy of the offer list. Despite the name, it holds the offers still in play: each
    ''' exclusion pass removes from it, and what is left is sorted and priced against.
    ''' </summary>
    Private removedOtherSellers As ArrayList
    ''' <summary>
    ''' Price of the isAmazon offer, written by StockMWS and by the out-of-stock exclusion.
    ''' setPriceState2 falls back to it when the unfiltered list has no usable isAmazon price. It is
    ''' not cleared between calls.
    ''' </summary>
    Private AmazonPrice As Integer
    ''' <summary>
    ''' True when our registered condition is 4 or 8. It selects the KA branch in setStatePrice,
    ''' keeps condition-6 offers in the pool and skips cart handling.
    ''' </summary>
    Private isKA As Boolean
    ''' <summary>
    ''' False for a first listing (starting price 0) and True when repricing an existing listing.
    ''' Many branches differ on it, and isOnlyOne counts quantities differently in each case.
    ''' </summary>
    Private isPriceChange As Boolean = True
    ''' <summary>
    ''' Starts each call as our own price and is replaced by the first remaining offer after the
    ''' condition-6 exclusion; setStatePrice only reads its isAmazon flag, in the long-stock
    ''' branches.
    ''' </summary>
    Private LowOtherSeller As OtherSeller
    ''' <summary>
    ''' First remaining offer taken just before the FBA-only filter, so it can be a non-FBA offer;
    ''' Nothing when the pool was already empty. It is the fallback target in the FBA long-stock
    ''' branches and in setPriceState3.
    ''' </summary>
    Private IncludeFBALowOtherSeller As OtherSeller
    Private AmazonAsin As String
    ''' <summary>
    ''' First offer of GI's unfiltered list whose ConditionSymeren is below 6, or the same offer as
    ''' LowPriceAcceptableOver when there is none; it is the target of long-stock branch B.
    ''' </summary>
    Private LowPriceGoodOver As OtherSeller
    ''' <summary>
    ''' First offer of GI's unfiltered list in any condition; it is the target of long-stock branch
    ''' A.
    ''' </summary>
    Private LowPriceAcceptableOver As OtherSeller
    ''' <summary>
    ''' Optional condition text from the caller. It is only overwritten when an argument is given,
    ''' so a call without one keeps the previous call's text. setPriceState3 uses it to decide
    ''' whether a condition-6 fallback offer is raised by 10 percent.
    ''' </summary>
    Private conditionSymerenSetting As String
    ''' <summary>
    ''' Returns a PriceComment holding the chosen price and shipping. Step order matters: the
    ''' starting price and isPriceChange must be known before the early exits; stock must be judged
    ''' before the stock and Amazon exclusions; the pool must be sorted before the Amazon tie rule;
    ''' and floors and ceilings come last so they override everything before them. Each step wraps
    ''' its own failure in an ApplicationException that names the step.
    ''' </summary>
    Public Overridable Function PriceChange(ByVal GI As GoodsInfo, ByVal teika As String, Optional ByVal conditionSymeren As String = Nothing) As PriceComment
        ' Reset per call so offers chosen for the previous product do not leak into this one.
        LowOtherSeller = New OtherSeller
        IncludeFBALowOtherSeller = New OtherSeller
        GI.objGoods.strNoCompare = ""
        If GI Is Nothing Then
            Throw New System.ApplicationException("GI is nothing by PriceChange.PriceChange(ByVal GI As GoodsInfo)")
        End If
        If conditionSymeren IsNot Nothing Then
            conditionSymerenSetting = conditionSymeren
        End If
        ' ProcRec1 receives the reason for skipping, ProcRec2 the offer exclusions and the final
        ' comparison list, ProcRec3 the state decision, ProcRec4 cart adjustments and ProcRec5
        ' floor and ceiling clamps; all five are cleared so each run reports only itself.
        GI.objGoods.ProcRec1 = ""
        GI.objGoods.ProcRec2 = ""   '除外価格等　　★★★他出品★★★
        GI.objGoods.ProcRec3 = ""
        GI.objGoods.ProcRec4 = ""
        GI.objGoods.ProcRec5 = ""

        Dim NowPrice As Integer   '現在価格（送料込）（マイナス排除後使用）
        Dim result As New PriceComment

        'Amazon情報がとれていたらそれを、なければ現在設定している価格と配送料を取得

        If GI.objGoods IsNot Nothing AndAlso GI.objGoods.isMyAmazonDataGet Then
            ' Our own price as last fetched from the marketplace is preferred; otherwise the
            ' registered current price and the record's shipping charge are used. NowPrice keeps
            ' this starting price for the collector exclusion below, even after result.Price
            ' changes.
            result.Price = GI.objGoods.myAmazonPrice
            result.MyShippingPrice = GI.objGoods.myAmazonShippingPrice
            NowPrice = result.Price
        Else
            If GI.objGoods IsNot Nothing Then
                result.Price = GI.GoodsRegist.CurrentPrice
                result.MyShippingPrice = GI.objGoods.Haisouryou
                NowPrice = result.Price
            Else
                Throw New System.ApplicationException("GI.GoodsResist is nothing by PriceChange.PriceChange(ByVal GI As GoodsInfo)")
            End If
        End If
        ' Scratch list reused by every exclusion pass. Offers are first collected here and then
        ' removed in a second loop, because removing from removedOtherSellers while For Each walks
        ' it would throw an InvalidOperationException.
        Dim lstExtremeRemovedOtherSellers As New List(Of OtherSeller)

        Dim retTempPriceChange As New PriceComment
        Dim TeikaNumeric As Integer
        Dim OtherSellers As List(Of OtherSeller)
        Dim selfOtherSeller As OtherSeller
        Dim blnOnlyOne As Boolean
        Dim oos As OtherSeller
        Try
            '現在価格などをセット
            retTempPriceChange.Price = GI.GoodsRegist.CurrentPrice   '訂正前価格　　※出品時に1為してしまってあるのでそのまま、Goodsに諸々のデータが書かれていればそれを、更新日の価格と合わせる　（但し関数がミスっても、それで上書きすることは無い）　
            ' LowOtherSeller starts as our own price, so it still has a value if no offer remains
            ' to replace it later.
            LowOtherSeller.Price = result.Price     '送料を考慮しない場合は、これに変える
            LowOtherSeller.Totalprice = result.TotalPrice
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(現在価格などをセット) " & vbCrLf & ex.ToString)
        End Try

        Try
            '現在価格にて、出品時か判断
            If IsNumeric(teika.Trim) Then
                ' A value that IsNumeric rejects gives 0, and 0 later selects the 5000 default in
                ' the only-one and empty-pool paths.
                TeikaNumeric = teika.Trim
            Else
                TeikaNumeric = 0
            End If
            ' A zero starting price marks a first listing. isPriceChange becomes False, and the
            ' price is rebuilt as the larger of the outline price (or teika) and the lowest offer
            ' Price. Example: outline 800 with offers at 1200 and 1500 gives 1200; outline 2000
            ' keeps 2000.
            If result.Price = 0 Then
                isPriceChange = False
                '出品時
                If GI.GoodsOutline IsNot Nothing Then
                    result.Price = GI.GoodsOutline.Price  '現在の価格を、アマゾンに出品されている最安値にする
                Else
                    result.Price = TeikaNumeric
                End If

                'アマゾンに出品されている中で、最安値を取得
                Dim Tmp As Integer = 9999999
                Try
                    For Each OtherSellerWork As OtherSeller In GI.GoodsOtherSeller.OtherSellers
                        If OtherSellerWork.Price < Tmp Then
                            Tmp = OtherSellerWork.Price
                        End If
                    Next
                Catch ex As Exception
                    Throw New System.ApplicationException("PriceChange.PriceChange(最安値取得) " & vbCrLf & ex.ToString)
                End Try

                If Tmp > result.Price Then
                    result.Price = Tmp
                End If

                ' A first listing fulfilled by FBA carries no shipping charge of its own.
                If GI.objGoods.isFBA Then
                    result.MyShippingPrice = 0
                Else
                    result.MyShippingPrice = GI.objGoods.Haisouryou
                End If
            Else
                isPriceChange = True
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(現在価格にて、出品時か判断) " & vbCrLf & ex.ToString)
        End Try

        '自分の出品を残し、他出品者を残す
        OtherSellers = GI.GoodsOtherSeller.OtherSellers

        ' The ArrayList is a new list, so removals below leave GI's list intact, but its elements
        ' are the same OtherSeller objects; later steps that assign an offer's Price also change
        ' GI's offer.
        removedOtherSellers = New System.Collections.ArrayList(OtherSellers)

        'カートのマーク設定
        Try
            ' A cart held by the requester gets a star. For a held used cart the star also depends
            ' on the new cart and the category: an isAmazon new cart always means a star;
            ' otherwise music up to 2500, dvd up to 6000 and other media up to 2000 get a star,
            ' and everything else gets "*". Example: a dvd used cart at 5800 gets a star, at 6500
            ' "*". Cart handling below only tests for the star.
            If GI.GoodsOtherSeller.CartNew IsNot Nothing AndAlso GI.GoodsOtherSeller.CartNew.isbelongsToRequester Then
                GI.GoodsOtherSeller.CartNewMark = "★"
            Else
                GI.GoodsOtherSeller.CartNewMark = ""
            End If
            If GI.GoodsOtherSeller.CartUsed IsNot Nothing AndAlso GI.GoodsOtherSeller.CartUsed.isbelongsToRequester Then
                If GI.GoodsOtherSeller.CartNew IsNot Nothing AndAlso GI.GoodsOtherSeller.CartNew.isAmazon Then
                    GI.GoodsOtherSeller.CartUsedMark = "★"
                Else
                    If UtilSymeren.getCategory(GI) = "music" Then
                        If GI.GoodsOtherSeller.CartUsed.Price <= 2500 Then
                            GI.GoodsOtherSeller.CartUsedMark = "★"  'ミュージック2500以下なら自分とする
                        Else
                            GI.GoodsOtherSeller.CartUsedMark = "*"
                        End If
                    ElseIf UtilSymeren.getCategory(GI) = "dvd" Then
                        If GI.GoodsOtherSeller.CartUsed.Price <= 6000 Then
                            GI.GoodsOtherSeller.CartUsedMark = "★"  'DVD6000以下なら自分とする
                        Else
                            GI.GoodsOtherSeller.CartUsedMark = "*"
                        End If
                    Else
                        If Not (UtilSymeren.isMedia(GI)) Then
                            GI.GoodsOtherSeller.CartUsedMark = "*"
                        Else
                            If GI.GoodsOtherSeller.CartUsed.Price <= 2000 Then
                                GI.GoodsOtherSeller.CartUsedMark = "★"  'ミュージック・DVD以外のメディア2000以下なら自分とする
                            Else
                                GI.GoodsOtherSeller.CartUsedMark = "*"
                            End If
                        End If
                    End If
                End If
            Else
                GI.GoodsOtherSeller.CartUsedMark = ""
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(カートのマーク設定) " & vbCrLf & ex.ToString)
        End Try

        '価格を返して終了
        Try
            ' Any status other than "Success" stops here with the starting price and
            ' isNotPriceChange set; both branches do the same. No exclusion pass has run yet, so
            ' ProcRec2 stays empty.
            result.status = GI.status
            If GI.status <> "Success" Then
                If isPriceChange Then
                    result.isNotPriceChange = True
                    GI.objGoods.ProcRec1 = "アマゾンから価格情報を正確に取得できなかったので、価格最適化しませんでした。"
                    Return result
                Else
                    result.isNotPriceChange = True
                    GI.objGoods.ProcRec1 = "アマゾンから価格情報を正確に取得できなかったので、価格最適化しませんでした。"
                    Return result
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(価格が正常に取得できなかったので、何もしないで終了) " & vbCrLf & ex.ToString)
        End Try

        '価格最適化除外の場合、（訂正後の）現在価格を返して終了
        Try
            ' The per-item opt-out only applies when repricing; a first listing is still priced.
            If GI.GoodsRegist.NotPriceChange And isPriceChange Then
                result.isNotPriceChange = True
                GI.objGoods.ProcRec1 = "「価格最適化除外」がチェックされていたので、価格最適化しませんでした。"
                Return result
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(価格最適化除外の場合、（訂正後の）現在価格を返して終了) " & vbCrLf & ex.ToString)
        End Try

        'カート取得している場合は、価格を変更しない
        Try
            ' With this setting on, a held new or used cart returns the starting price;
            ' isNotPriceChange is left untouched here.
            If isPriceChange AndAlso frmPriceChgMWS.isCartNotPriceChange Then
                If (GI.GoodsOtherSeller.CartNew IsNot Nothing AndAlso GI.GoodsOtherSeller.CartNew.isbelongsToRequester) Or (GI.GoodsOtherSeller.CartUsed IsNot Nothing AndAlso GI.GoodsOtherSeller.CartUsed.isbelongsToRequester) Then
                    GI.objGoods.ProcRec1 = "「カート取得している場合は、価格を変更しない」がチェックされていたので、価格最適化しませんでした。"
                    Return result
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(カート取得している場合～) " & vbCrLf & ex.ToString)
        End Try

        '新品は価格最適化しない
        Try
            ' Three exits: a condition-11 registration when the new-item setting is on; any
            ' condition-11 book, whatever the settings or isPriceChange; and condition 1 or 5 when
            ' the almost-new setting is on. The book test reads objGoods.Condition, while the
            ' other two read GoodsRegist.Condition.
            If isPriceChange AndAlso frmPriceChgMWS.isSinpinNotPriceChange AndAlso GI.GoodsRegist.Condition = 11 Then
                GI.objGoods.ProcRec1 = "「新品は価格最適化しない」がチェックされていたので、価格最適化しませんでした。"
                Return result
            ElseIf GI.objGoods.Condition = 11 AndAlso UtilSymeren.isBook(GI) Then
                GI.objGoods.ProcRec3 &= vbCrLf & "本で新品と判断されたので、強制的に価格最適化しませんでした。" & vbCrLf
                Return result
            ElseIf isPriceChange AndAlso frmPriceChgMWS.isHoboSinpinNotPriceChange AndAlso (GI.GoodsRegist.Condition = 1 Or GI.GoodsRegist.Condition = 5) Then
                GI.objGoods.ProcRec1 = "「ほぼ新品は価格最適化しない」がチェックされていたので、価格最適化しませんでした。"
                Return result
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(新品・ほぼ新品は価格最適化しない) " & vbCrLf & ex.ToString)
        End Try

        '自出品が可かどうか
        Try
            If GI.GoodsRegist.Condition = 4 Or GI.GoodsRegist.Condition = 8 Then
                isKA = True
            Else
                isKA = False
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(自出品が可かどうか) " & vbCrLf & ex.ToString)
        End Try

        '自出品品より高い価格のコレクター商品を除外
        Try
            ' Drops offers with ConditionAmazon 5 to 8 and a non-zero Price above our starting
            ' price. Example with NowPrice 1500: such an offer at 2000 goes, one at 1200 stays. A
            ' first listing has NowPrice 0 and skips this pass.
            lstExtremeRemovedOtherSellers.Clear()
            If NowPrice <> 0 Then
                For Each objOtherSeller As OtherSeller In removedOtherSellers
                    If objOtherSeller.ConditionAmazon > 4 AndAlso objOtherSeller.ConditionAmazon < 9 AndAlso objOtherSeller.Price <> 0 AndAlso objOtherSeller.Price > NowPrice Then
                        lstExtremeRemovedOtherSellers.Add(objOtherSeller)
                    End If
                Next
            End If
            If lstExtremeRemovedOtherSellers.Count > 0 Then
                For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                    GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、自出品品より高い価格のコレクター商品と判断されたので除外しました。" & vbCrLf
                    removedOtherSellers.Remove(oOtherSeller)
                Next
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(自出品品より高い価格のコレクター商品を除外) " & vbCrLf & ex.ToString)
        End Try

        'アマゾン在庫判定・除外
        Try
            ' The MWS path judges stock from the isAmazon offer in the offer list; the other path
            ' judges it from the product outline. Both set isAmazonStock, and this must happen
            ' before the two passes below that read it.
            If GI.isMWS Then
                AmazonAsin = GI.objGoods.ProductId
                StockMWS(OtherSellers)
            Else
                Stock(GI.GoodsOutline)
            End If

            lstExtremeRemovedOtherSellers.Clear()
            ' When stock is judged absent, every isAmazon offer and every offer with the fixed
            ' seller ID leaves the pool; AmazonPrice ends up as the price of the last such offer
            ' found.
            If Not isAmazonStock Then
                For Each objOtherSeller As OtherSeller In removedOtherSellers
                    If objOtherSeller.isAmazon OrElse objOtherSeller.SellerID = "AN1VRQENFRJN5" Then
                        lstExtremeRemovedOtherSellers.Add(objOtherSeller)
                        AmazonPrice = objOtherSeller.Price
                    End If
                Next
            End If
            If lstExtremeRemovedOtherSellers.Count > 0 Then
                For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                    GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、アマゾン在庫なしと判断されたので除外しました。" & vbCrLf
                    removedOtherSellers.Remove(oOtherSeller)
                Next
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(アマゾン在庫判定・除外) " & vbCrLf & ex.ToString)
        End Try

        'アマゾン・除外
        Try
            ' AmazonIgnore 0 turns this pass off. Otherwise, while stock is judged present,
            ' isAmazon offers in condition 11 with more than 130000 feedbacks and a rating of
            ' exactly 98 are dropped: always for setting 1, and for setting 2 only when the
            ' current ranking is between 1 and 100.
            If frmPriceChgMWS.AmazonIgnore > 0 Then
                lstExtremeRemovedOtherSellers.Clear()
                If isAmazonStock Then
                    For Each objOtherSeller As OtherSeller In removedOtherSellers
                        If objOtherSeller.isAmazon And objOtherSeller.ConditionAmazon = 11 And objOtherSeller.Feedback > 130000 And objOtherSeller.SellerPositiveFeedbackRating = 98 Then
                            If frmPriceChgMWS.AmazonIgnore = 1 Then
                                lstExtremeRemovedOtherSellers.Add(objOtherSeller)
                            ElseIf frmPriceChgMWS.AmazonIgnore = 2 And GI.objGoods.CurrentRanking >= 1 And GI.objGoods.CurrentRanking <= 100 Then
                                lstExtremeRemovedOtherSellers.Add(objOtherSeller)
                            End If
                        End If
                    Next
                End If
                If lstExtremeRemovedOtherSellers.Count > 0 Then
                    For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                        GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、アマゾンと判断されたので除外しました。" & vbCrLf
                        removedOtherSellers.Remove(oOtherSeller)
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(アマゾン・除外) " & vbCrLf & ex.ToString)
        End Try

        '自分と判断されたら除外
        lstExtremeRemovedOtherSellers.Clear()
        ' Only the first offer whose sellID matches our seller ID is removed. It is kept in
        ' selfOtherSeller as a last-resort comparison target.
        For Each CopyOtherSeller As OtherSeller In removedOtherSellers
            If CopyOtherSeller.sellID = UtilSymeren.SellerID Then
                selfOtherSeller = CopyOtherSeller
                lstExtremeRemovedOtherSellers.Add(CopyOtherSeller)
                Exit For
            End If
        Next
        If lstExtremeRemovedOtherSellers.Count > 0 Then
            For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、自分と判断されたので除外されました。" & vbCrLf
                removedOtherSellers.Remove(oOtherSeller)
            Next
        End If

        '実際最安値取得
        Try
            ' oos becomes the first remaining offer in current list order, or our own offer if
            ' nothing else is left, or stays Nothing. setStatePrice receives it when later passes
            ' empty the pool.
            If removedOtherSellers.Count >= 0 Then
                If removedOtherSellers.Count = 0 And selfOtherSeller IsNot Nothing Then
                    oos = selfOtherSeller
                ElseIf removedOtherSellers.Count > 0 Then
                    oos = removedOtherSellers(0)
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(実際最安値取得) " & vbCrLf & ex.ToString)
        End Try

        ' Both thresholds come from GI's full, unfiltered list, so no exclusion above or below
        ' affects them.
        SetLowPrice(GI)  '★

        '極端除外１
        ExtremeExcept(GI)
        '極端除外２ 
        ExtremeExcept2(GI)

        '極端除外３ 
        If Not frmPriceChgMWS.isHighUnderLimitNoIgnore Then  'add 20210624
            ' Runs only when isHighUnderLimitNoIgnore is off; the other three extreme-price passes
            ' run regardless and check CPSecandPriceChkFlg themselves.
            ExtremeExcept3(GI)
        End If

        '極端除外４ 
        ExtremeExcept4(GI)

        '可を除外、最低価格保存
        Try
            ' When our listing is not 可, 可 offers (Symeren 6) leave the pool. LowOtherSeller then
            ' takes the first remaining offer; with none left it keeps our own price set at the
            ' start.
            If Not isKA Then
                lstExtremeRemovedOtherSellers.Clear()
                For Each ooss As OtherSeller In removedOtherSellers
                    If ooss.ConditionSymeren = 6 Then
                        lstExtremeRemovedOtherSellers.Add(ooss)
                    End If
                Next
                If lstExtremeRemovedOtherSellers.Count > 0 Then
                    For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                        GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、可と判断されたので除外しました。" & vbCrLf
                        removedOtherSellers.Remove(oOtherSeller)
                    Next

                End If
            End If
            If removedOtherSellers.Count > 0 Then
                LowOtherSeller = removedOtherSellers(0)
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(可を除外、最低価格保存) " & vbCrLf & ex.ToString)
        End Try

        '低評価、初心者、自出品者、FBA以外除外、特定出品者除外
        Try
            lstExtremeRemovedOtherSellers.Clear()
            '低評価除外
            If frmPriceChgMWS.isLowRating Then
                ' With the setting on, non-isAmazon offers whose positive-feedback rating is below
                ' LowRatingLimit are removed.
                For Each LowRating As OtherSeller In removedOtherSellers
                    If LowRating.SellerPositiveFeedbackRating < frmPriceChgMWS.LowRatingLimit And LowRating.isAmazon = False Then
                        lstExtremeRemovedOtherSellers.Add(LowRating)
                    End If
                Next
                If lstExtremeRemovedOtherSellers.Count > 0 Then
                    For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                        GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、評価が低い出品者と判断されたので除外されました。" & vbCrLf
                        removedOtherSellers.Remove(oOtherSeller)
                    Next
                End If
            End If

            '初心者除外 add 20210506
            lstExtremeRemovedOtherSellers.Clear()
            ' With the environment flag set, offers whose Begginer flag is set are removed.
            If dbEnvironment.Environment.CPIgnoreBeginneFlg Then
                For Each oOtherSeller As OtherSeller In removedOtherSellers
                    If oOtherSeller.Begginer Then
                        lstExtremeRemovedOtherSellers.Add(oOtherSeller)
                    End If
                Next
                If lstExtremeRemovedOtherSellers.Count > 0 Then
                    For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                        GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、評価数１０未満の出品者（初心者）と判断されたので除外されました。" & vbCrLf
                        removedOtherSellers.Remove(oOtherSeller)
                    Next
                End If

            End If

            '評価数多
            lstExtremeRemovedOtherSellers.Clear()
            If frmPriceChgMWS.isBigShop Then
                ' Offers with more feedbacks than HightEvaluationLimit are removed, except
                ' isAmazon offers and the fixed seller ID.
                For Each objOtherSeller As OtherSeller In removedOtherSellers
                    If objOtherSeller.intFeedback > frmPriceChgMWS.HightEvaluationLimit AndAlso Not objOtherSeller.isAmazon AndAlso objOtherSeller.SellerID <> "AN1VRQENFRJN5" Then
                        lstExtremeRemovedOtherSellers.Add(objOtherSeller)
                    End If
                Next
                If lstExtremeRemovedOtherSellers.Count > 0 Then
                    For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                        GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、評価数の多い大型店舗と判断されたので除外しました。" & vbCrLf
                        removedOtherSellers.Remove(oOtherSeller)
                    Next
                End If
            End If

            ' Snapshot taken before the FBA-only filter. The pool only shrinks after this point,
            ' so a non-empty pool later means this field is not Nothing.
            If removedOtherSellers.Count > 0 Then
                IncludeFBALowOtherSeller = removedOtherSellers(0)
            Else
                IncludeFBALowOtherSeller = Nothing
            End If

            'FBA以外除外
            lstExtremeRemovedOtherSellers.Clear()
            ' Applies only when our registration is FBA and the FBA-only setting is on; every
            ' offer without IsFBA then goes.
            If GI.GoodsRegist.isFBA AndAlso frmPriceChgMWS.isFBAOnly Then
                For Each objOtherSeller As OtherSeller In removedOtherSellers
                    If Not (objOtherSeller.IsFBA) Then
                        lstExtremeRemovedOtherSellers.Add(objOtherSeller)
                    End If
                Next
                If lstExtremeRemovedOtherSellers.Count > 0 Then
                    For Each oOtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                        GI.objGoods.ProcRec2 &= oOtherSeller.Price & "+" & oOtherSeller.ShippingPrice & "円" & " (評価数" & oOtherSeller.Feedback & ") は、FBA以外だったので、除外しました。" & vbCrLf
                        removedOtherSellers.Remove(oOtherSeller)
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(初心者除外、FBA以外除外、特定出品者除外) " & vbCrLf & ex.ToString)
        End Try

        '除外リストを減らすために必要！！！！
        If frmPriceChgMWS.isRemoveUsed Then
            ' With isRemoveUsed set and our condition between 5 and 8, offers with ConditionAmazon
            ' below 5 leave the pool. Example: ours 6, offers in 3 and 7: the 3 goes, the 7 stays.
            If GI.objGoods.Condition >= 5 AndAlso GI.objGoods.Condition < 9 Then
                lstExtremeRemovedOtherSellers.Clear()
                For Each objOtherSeller As OtherSeller In removedOtherSellers
                    If objOtherSeller.ConditionAmazon < 5 Then
                        lstExtremeRemovedOtherSellers.Add(objOtherSeller)
                    End If
                Next
                If lstExtremeRemovedOtherSellers.Count > 0 Then
                    For Each OtherSeller As OtherSeller In lstExtremeRemovedOtherSellers
                        GI.objGoods.ProcRec2 &= "自出品がコレクターで、" & OtherSeller.Price & "+" & OtherSeller.ShippingPrice & "円" & " (評価数" & OtherSeller.Feedback & ") の他出品は、中古と判断されたので除外されました。" & vbCrLf
                        removedOtherSellers.Remove(OtherSeller)
                    Next
                End If
            End If
        End If

        '価格最適化対象となる出品は
        GI.objGoods.ProcRec2 &= vbCrLf & "「価格最適化」対象となる出品は " & vbCrLf

        ' Builds a display-only list in which offers equal in sellID, Price, ConditionAmazon and
        ' Feedback appear once. The pool itself keeps duplicates, so the counts used below still
        ' include them.
        Dim oSelleres As New ArrayList
        For Each nos As OtherSeller In removedOtherSellers
            Dim flg As Boolean = True
            For Each nosw As OtherSeller In oSelleres
                If nosw.sellID = nos.sellID AndAlso nosw.Price = nos.Price AndAlso nosw.ConditionAmazon = nos.ConditionAmazon AndAlso nosw.Feedback = nos.Feedback Then
                    flg = False
                    Exit For
                End If
            Next
            If flg Then oSelleres.Add(nos)
        Next

        For Each nos As OtherSeller In oSelleres
            ' Each listed offer also shows its condition text and its point display.
            GI.objGoods.ProcRec2 &= nos.Price & "+" & nos.ShippingPrice & "円" & " (評価数" & nos.Feedback & ") " & nos.DispCondition4K & MwsResultClient.ShowAmazonPoint(nos.AmazonPoint) & vbCrLf
        Next

        If removedOtherSellers.Count = 0 Then
            GI.objGoods.ProcRec2 &= "ありません。" & vbCrLf & vbCrLf
        Else
            GI.objGoods.ProcRec2 &= "です。" & vbCrLf & vbCrLf
        End If

        '価格順にソート
        Try
            ' ArrayList.Sort uses OtherSeller's own comparison; the step's label names price
            ' order, and the uses of the first offer below rely on that order.
            removedOtherSellers.Sort()
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(価格順にソート) " & vbCrLf & ex.ToString)
        End Try

        Dim No As OtherSeller
        Dim blnOK As Boolean
        Dim AP As OtherSeller
        Try
            '同値でアマゾンが最安値の場合、一番下に移動
            Dim intLastIndex As New Integer
            ' Finds the first isAmazon or fixed-ID offer whose total equals the first offer's
            ' total and moves it to index 0. Example totals [1000 seller, 1000 isAmazon, 1200]
            ' become [1000 isAmazon, 1000 seller, 1200], so the state logic meets the isAmazon
            ' offer first and prices it through state 2.
            For intLastIndex = 0 To removedOtherSellers.Count - 1
                No = removedOtherSellers(intLastIndex)
                If No.isAmazon OrElse No.SellerID = "AN1VRQENFRJN5" Then
                    If removedOtherSellers(0).Totalprice = No.Totalprice Then
                        AP = No
                        blnOK = True
                        Exit For
                    End If
                End If
            Next

            If blnOK Then
                removedOtherSellers.Remove(AP)
                removedOtherSellers.Insert(0, AP)
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(同値でアマゾンが最安値の場合、一番下に移動) " & vbCrLf & ex.ToString)
        End Try

        '除外対象となった他出品の価格を返して、「状況別価格決定」へ
        If removedOtherSellers.Count = 0 Then
            ' With an empty pool, the fallback from the earlier step is passed; otherwise the
            ' first, cheapest offer.
            setStatePrice(GI, result, oos, TeikaNumeric)
        Else
            setStatePrice(GI, result, removedOtherSellers(0), TeikaNumeric)
        End If

        'オンリー１設定
        Try
            ' Stored after setStatePrice on purpose: setStatePrice reads the value saved by the
            ' previous run to learn whether the item was already only-one.
            If isOnlyOne(GI) Then
                GI.objGoods.addYobi("isOnlyOne", "True")
                blnOnlyOne = True
            Else
                GI.objGoods.addYobi("isOnlyOne", "False")
                blnOnlyOne = False
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(オンリー１設定) " & vbCrLf & ex.ToString)
        End Try


        'カート処理
        Try
            ' Cart handling skips KA items and only-one items; media items also need FBA and a
            ' condition outside 5 to 8, while non-media items always qualify.
            If Not isKA Then
                If ((UtilSymeren.isMedia(GI) AndAlso GI.GoodsRegist.isFBA AndAlso (GI.GoodsRegist.Condition < 5 OrElse GI.GoodsRegist.Condition > 8)) Or Not (UtilSymeren.isMedia(GI))) AndAlso Not blnOnlyOne Then    'F
                    ' New cart, condition 11, non-book. Against an isAmazon cart, the price is the
                    ' cart price less AmazonCartYen or AmazonCartPercent; against another seller's
                    ' cart, less NewCartYen or NewCartPercent. Example: cart 3000 with NewCartYen
                    ' 10 gives 2990; with NewCartPercent 5 it gives 2850. With neither setting on,
                    ' the state price stays.
                    If GI.GoodsRegist.Condition = 11 AndAlso Not UtilSymeren.isBook(GI) AndAlso GI.GoodsOtherSeller.CartNew IsNot Nothing Then
                        If GI.GoodsOtherSeller.CartNew.isAmazon Then
                            If frmPriceChgMWS.isAmazonCartYen Then
                                result.setPrice(GI.GoodsOtherSeller.CartNew, GI)
                                result.Price -= frmPriceChgMWS.AmazonCartYen   'アマゾン前面カート取得設定を利用
                                GI.objGoods.ProcRec4 &= "新品カートがアマゾンだったので、「カート関連設定」の " & frmPriceChgMWS.AmazonCartYen & "円" & "で価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                            ElseIf frmPriceChgMWS.isAmazonCartPercent Then
                                result.setPrice(GI.GoodsOtherSeller.CartNew, GI)
                                result.Price *= (1 - frmPriceChgMWS.AmazonCartPercent / 100)    'アマゾン前面カート取得設定を利用
                                GI.objGoods.ProcRec4 &= "新品カートがアマゾンだったので、「カート関連設定」の " & frmPriceChgMWS.AmazonCartPercent & "％で価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                            End If
                        Else
                            ' Our own new cart: with isCartNotPriceChange on, a state price that
                            ' fell below the current price is put back to the current price.
                            If GI.GoodsOtherSeller.CartNewMark = "★" Then
                                If frmPriceChgMWS.isCartNotPriceChange Then
                                    GI.objGoods.ProcRec4 &= "新品カートがアマゾン以外ですが自分と判定されたので、カート取得処理はパスします。" & vbCrLf
                                    If GI.GoodsRegist.CurrentPrice > result.Price Then
                                        result.Price = GI.GoodsRegist.CurrentPrice
                                        GI.objGoods.ProcRec4 &= "価格が新品カートの価格未満に下がっていたので、改前の価格に戻して、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                                    End If
                                End If
                            Else
                                If frmPriceChgMWS.isNewCartYen Then
                                    result.setPrice(GI.GoodsOtherSeller.CartNew, GI)
                                    result.Price -= frmPriceChgMWS.NewCartYen   '新品カート取得設定を利用
                                    GI.objGoods.ProcRec4 &= "新品カートがアマゾン以外だったので、「カート関連設定」の " & frmPriceChgMWS.NewCartYen & "円" & "で価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                                ElseIf frmPriceChgMWS.isNewCartPercent Then
                                    result.setPrice(GI.GoodsOtherSeller.CartNew, GI)
                                    result.Price *= (1 - frmPriceChgMWS.NewCartPercent / 100)   '新品カート取得設定を利用
                                    GI.objGoods.ProcRec4 &= "新品カートがアマゾン以外だったので、「カート関連設定」の " & frmPriceChgMWS.NewCartPercent & "％で価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                                End If
                            End If
                        End If
                    ElseIf GI.GoodsRegist.Condition >= 5 AndAlso GI.GoodsRegist.Condition <= 8 Then
                        ' A used cart for conditions 5 to 8 follows the same pattern with the
                        ' used-cart settings; a non-star mark counts as another seller's cart.
                        If GI.GoodsOtherSeller.CartUsed IsNot Nothing Then
                            If GI.GoodsOtherSeller.CartUsedMark = "★" Then
                                If frmPriceChgMWS.isCartNotPriceChange Then
                                    GI.objGoods.ProcRec4 &= "中古カートが自分と判定されたので、カート取得処理はパスします。" & vbCrLf
                                    If GI.GoodsRegist.CurrentPrice > result.Price Then
                                        result.Price = GI.GoodsRegist.CurrentPrice
                                        GI.objGoods.ProcRec4 &= "価格が中古カートの価格未満に下がっていたので、改前の価格に戻して、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                                    End If
                                End If
                            Else
                                If frmPriceChgMWS.isUsedCartYen Then
                                    result.setPrice(GI.GoodsOtherSeller.CartUsed, GI)
                                    result.Price -= frmPriceChgMWS.UsedCartYen    '中古カート取得設定を利用
                                    GI.objGoods.ProcRec4 &= "中古カートだったので、「カート関連設定」の" & "円で価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                                ElseIf frmPriceChgMWS.isUsedCartPercent Then
                                    result.setPrice(GI.GoodsOtherSeller.CartUsed, GI)
                                    result.Price *= (1 - frmPriceChgMWS.UsedCartPercent / 100)    '中古カート取得設定を利用
                                    GI.objGoods.ProcRec4 &= "中古カートだったので、「カート関連設定」の％で価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(カート処理) " & vbCrLf & ex.ToString)
        End Try


        '仕入れ価格以下になった場合は、仕入れ価格から「」円以上下げないときの最低価格にする

        Try
            If frmPriceChgMWS.isUnderPriceSiire Then
                ' Floor at purchase price minus UnderPriceSiire. Example: purchase 1000 and
                ' allowance 200 turn a price of 700 into 800; a price of 850 is left alone.
                If result.Price < (GI.objGoods.PurchasePrice - frmPriceChgMWS.UnderPriceSiire) Then
                    result.Price = GI.objGoods.PurchasePrice - frmPriceChgMWS.UnderPriceSiire
                    GI.objGoods.ProcRec5 &= "仕入れ価格以下になったので、[価格最適化制限事項]の「仕入れ価格から " & frmPriceChgMWS.UnderPriceSiire & "円以上は値下げしない」の条件で、価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                    GI.objGoods.isLimitOver = True
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(仕入れ価格から○円以上下げない) " & vbCrLf & ex.ToString)
        End Try

        '最低下限％
        Dim NowPrice_Percent As Integer
        Try
            ' Runs only when repricing with a rate limit. LP is the fractional drop from the
            ' current price, and a drop larger than LimitRate percent is cut back to exactly that.
            ' Example: current 2000, new 1500, LimitRate 10: LP 0.25 exceeds 0.10, so the price
            ' becomes 1800. isLimitOver is set whenever this block runs, clamped or not.
            If isPriceChange And Environment.isLimitRate Then
                If GI.objGoods IsNot Nothing AndAlso GI.objGoods.isMyAmazonDataGet Then
                    NowPrice_Percent = GI.objGoods.myAmazonPrice
                ElseIf GI.objGoods IsNot Nothing Then
                    NowPrice_Percent = GI.GoodsRegist.CurrentPrice
                End If

                Dim LP As Single = (NowPrice_Percent - result.Price) / NowPrice_Percent
                If (Environment.LimitRate / 100) < LP Then
                    GI.objGoods.ProcRec5 &= "現在価格が " & NowPrice_Percent & "円で、最適化後の価格が " & result.Price & "円の為、" & vbCrLf
                    result.Price = NowPrice_Percent * CSng((100 - Environment.LimitRate) / 100)
                    ' Only a LimitRate of 0 makes the clamp return the current price; one yen is
                    ' then taken off, so 2000 becomes 1999.
                    If result.Price = NowPrice_Percent Then
                        result.Price -= 1
                        GI.objGoods.ProcRec5 &= "現在価格の " & Environment.LimitRate & "％以上は、値下げしない　の設定で価格最適化した所、同額になったので1円下げて" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                    Else
                        GI.objGoods.ProcRec5 &= "現在価格の " & Environment.LimitRate & "％以上は、値下げしない　の設定で価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                    End If

                End If
                GI.objGoods.isLimitOver = True
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(最低下限％) " & vbCrLf & ex.ToString)
        End Try


        Try
            'マケプレプライム全体下限、全体下限、FBA全体下限、個別上限・下限
            If GI.GoodsRegist.isFBA = False Then
                ' Self-shipped items: the marketplace-prime floor applies when the item is judged
                ' prime-eligible and the price is below MarketLowPrice; otherwise the general
                ' self-shipped floor CPUnderPrice is checked.
                If frmPriceChgMWS.getMarketPlacePrimeJudgment(GI.objGoods, frmPriceChgMWS.MarketPlacePrimeShipGroup) AndAlso frmPriceChgMWS.MarketLowPrice > result.Price Then
                    result.Price = frmPriceChgMWS.MarketLowPrice
                    GI.objGoods.ProcRec5 &= "マケプレプライム全体下限価格に価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                    GI.objGoods.isLimitOver = True
                ElseIf Environment.CPUnderPrice > result.Price Then
                    result.Price = Environment.CPUnderPrice
                    GI.objGoods.ProcRec5 &= "自己発送全体下限価格に価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                    GI.objGoods.isLimitOver = True
                End If
            End If
            ' FBA items have their own floor, FBALowPrice.
            If GI.GoodsRegist.isFBA = True AndAlso result.Price < frmPriceChgMWS.FBALowPrice Then
                result.Price = frmPriceChgMWS.FBALowPrice
                GI.objGoods.ProcRec5 &= "FBA全体下限価格に価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                GI.objGoods.isLimitOver = True
            End If
            ' Per-item ceiling, then per-item floor; when both apply, the floor is checked last
            ' and wins.
            If GI.GoodsRegist.HighPrice > 0 AndAlso result.Price > GI.GoodsRegist.HighPrice Then
                result.Price = GI.GoodsRegist.HighPrice
                GI.objGoods.ProcRec5 &= "個別上限価格に価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                GI.objGoods.isLimitOver = True
            End If
            If GI.GoodsRegist.LowPrice > 0 AndAlso result.Price < GI.GoodsRegist.LowPrice Then
                result.Price = GI.GoodsRegist.LowPrice
                GI.objGoods.ProcRec5 &= "個別下限価格に価格最適化し、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
                GI.objGoods.isLimitOver = True
            End If

            '本で新品と判断されたら、出品価格にする
            If GI.objGoods.Condition = 11 AndAlso UtilSymeren.isBook(GI) AndAlso result.Price <> TeikaNumeric Then
                ' A condition-11 book is set back to teika.
                result.Price = teika
                GI.objGoods.ProcRec3 &= vbCrLf & "本で新品と判断されたので、" & result.Price & "+" & result.MyShippingPrice & "円になりました。" & vbCrLf
            End If


            '１円は避けたい♪
            If result.Price < 1 Then
                ' Final guard for runs that get this far: the returned price is at least 1.
                result.Price = 1
                GI.objGoods.ProcRec5 &= "1円未満になったので、1円に価格最適化されました。" & vbCrLf
            End If

        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange(下限・個別安値等) " & vbCrLf & ex.ToString)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Both fields are read from GI's unfiltered offer list and are Nothing when that list is
    ''' empty.
    ''' </summary>
    Private Sub SetLowPrice(ByVal GI As GoodsInfo)
        LowPriceAcceptableOver = GI.GoodsOtherSeller.OtherSellers.FirstOrDefault
        LowPriceGoodOver = GI.GoodsOtherSeller.OtherSellers.FirstOrDefault(Function(x) x.ConditionSymeren < 6)
        If LowPriceGoodOver Is Nothing Then LowPriceGoodOver = LowPriceAcceptableOver
    End Sub


    ''' <summary>
    ''' Chooses one pricing state, tested in this order: only-one; isAmazon in stock with fewer than
    ''' two remaining offers and AmazonIgnore 0; KA with a comparison offer; long-stock A;
    ''' long-stock B; otherwise state 3 via setPriceState3. The first matching branch writes ret.
    ''' </summary>
    Private Sub setStatePrice(ByVal GI As GoodsInfo, ByVal ret As PriceComment, ByVal LowestOS As OtherSeller, ByVal intTeika As Integer)

        Dim tempOS As OtherSeller

        Try
            ' Repricing: if the previous run did not store True, or an item ceiling exists, the
            ' current price is raised by CPOnlyOnePrice (3000 with 500 gives 3500); otherwise the
            ' current price stays. First listing: teika plus CPOnlyOnePrice, or 5000 without
            ' teika.
            If isOnlyOne(GI) Then
                If isPriceChange Then
                    If GI.objGoods.getYobi("isOnlyOne").Trim = "False" Then
                        ret.Price = GI.GoodsRegist.CurrentPrice + Environment.CPOnlyOnePrice
                        GI.objGoods.ProcRec3 &= "前回はオンリー１では無かったので、オンリー１（状況１）の設定で価格最適化します。" & vbCrLf
                    Else
                        If GI.GoodsRegist.HighPrice > 0 Then
                            ret.Price = GI.GoodsRegist.CurrentPrice + Environment.CPOnlyOnePrice
                            GI.objGoods.ProcRec3 &= "オンリー１と判断され、前回もオンリー１でしたが、個別価格上限金額が設定されているので、再度、オンリー１（状況１）の設定で価格最適化します。" & vbCrLf
                        Else
                            ret.Price = GI.GoodsRegist.CurrentPrice
                            GI.objGoods.ProcRec3 &= "オンリー１と判断されましたが、前回もオンリー１だったので、オンリー１（状況１）の設定での価格最適化は行いません。" & vbCrLf
                        End If
                    End If
                Else
                    If intTeika > 0 Then
                        ret.Price = intTeika + Environment.CPOnlyOnePrice
                    Else
                        ret.Price = 5000
                    End If
                End If

            ElseIf isAmazonStock And removedOtherSellers.Count < 2 And frmPriceChgMWS.AmazonIgnore = 0 Then
                ' State 2: the price is a percentage of the isAmazon offer.
                setPriceState2(ret, GI)   'amazon除外をするならば、在庫があっても通らなくてはいけない

            ElseIf isKA AndAlso LowestOS IsNot Nothing Then
                ' KA branch; LowestOS can be the fallback from PriceChange when the pool is empty.
                If removedOtherSellers.Count = 0 Then
                    GI.objGoods.ProcRec3 &= "比較対象の出品が無いので、除外前の最安値を対象とします。" & vbCrLf
                End If
                ' Against a condition-6 offer, the off-price rule applies; against a
                ' better-condition offer, the KA yen or percent discount does. Example: lowest
                ' 2000 with KaYen 100 gives 1900; with KaPercent 10 it gives 1800.
                If LowestOS.ConditionSymeren = 6 Then
                    ret.setPrice(LowestOS, GI)
                    ret.Price = getOffPrice(ret.Price)
                    GI.objGoods.ProcRec3 &= LowestOS.Price & "+" & LowestOS.ShippingPrice & "円は最安値の可で、自分も可だったので、状況３で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                Else
                    ret.setPrice(LowestOS, GI)
                    Dim intBasePrice As Integer = ret.Price
                    If frmPriceChgMWS.isKaYen Then
                        ret.Price = intBasePrice - frmPriceChgMWS.KaYen
                        GI.objGoods.ProcRec3 &= "自分が可で、他出品最安値の" & LowestOS.Price & "+" & LowestOS.ShippingPrice & "円は可では無かったので、状況４で円引きで価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                    Else
                        ret.Price = intBasePrice * (1 - frmPriceChgMWS.KaPercent / 100)
                        GI.objGoods.ProcRec3 &= "自分が可で、他出品最安値の" & LowestOS.Price & "+" & LowestOS.ShippingPrice & "円は可では無かったので、状況４で％引きで価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                    End If
                End If

                'ここから処理Ａ　isPriceState5   add20200612
            ElseIf isPriceChange AndAlso DateDiff(DateInterval.Day, GI.GoodsRegist.ExhibitDate, Now) >= Environment.CPUnconditionalPeriod * 30 + Parameters.DeadlineMonthCompetitivePricing * 30 Then
                ' Branch A: listed for at least CPUnconditionalPeriod plus
                ' DeadlineMonthCompetitivePricing months, counted as 30 days each. It is tested
                ' before branch B because its threshold is larger. With 6 and 3, 270 days or more
                ' reach A, and 180 to 269 days reach B.
                GI.objGoods.ProcRec3 &= "状況５の長期保存に該当します。（可を含む最安値にする）" & vbCrLf
                ' New items return untouched when nothing is left to compare.
                If GI.objGoods.Condition = 11 Then
                    If removedOtherSellers.Count = 0 Then
                        GI.objGoods.ProcRec3 &= "新品商品が長期保存でしたが、比較対象がなかったので価格最適化しませんでした。" & vbCrLf
                        Return
                    End If
                    Dim isFindOs As Boolean = False
                    Dim i As Integer
                    ' Tries Symeren conditions 1 to 6 in turn and takes the first offer in list
                    ' order with that condition.
                    For i = 1 To 6
                        For Each objOtherSeller As OtherSeller In removedOtherSellers
                            If objOtherSeller.ConditionSymeren = i Then
                                tempOS = objOtherSeller
                                isFindOs = True
                                Exit For
                            End If
                        Next
                        If isFindOs Then Exit For
                    Next
                    ' tempOS is the condition match found by the loop; its price is copied without
                    ' a discount.
                    ret.setPrice(tempOS, GI)
                    GI.objGoods.ProcRec3 &= "新品商品が長期保存だったので、新品→ほぼ新品→・・・→可と検索し最初に見つかった金額にし、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                ElseIf GI.objGoods.isFBA Then
                    ' FBA items use the offer saved before the FBA-only filter; a non-empty pool
                    ' guarantees it is set.
                    If removedOtherSellers.Count = 0 Then
                        GI.objGoods.ProcRec3 &= "新品商品が長期保存でしたが、比較対象がなかったので価格最適化しませんでした。" & vbCrLf
                    Else
                        ret.setPrice(IncludeFBALowOtherSeller, GI)
                        GI.objGoods.ProcRec3 &= "比較対象の商品が見つからないので、「価格最適化」対象に自己出品も含めた中で最安値の、" & IncludeFBALowOtherSeller.Price & "+" & IncludeFBALowOtherSeller.ShippingPrice & "円になりました。" & vbCrLf
                    End If
                Else
                    ' Other items: an isAmazon LowOtherSeller with AmazonIgnore 0 goes to state 2;
                    ' otherwise the first offer of the unfiltered list, in any condition, less the
                    ' off-price amount.
                    If LowOtherSeller.isAmazon And frmPriceChgMWS.AmazonIgnore = 0 Then
                        setPriceState2(ret, GI)   'アマゾンを除外してないときで、最安値がアマゾンの場合
                    ElseIf removedOtherSellers.Count = 0 Then
                        GI.objGoods.ProcRec3 &= "長期保存でしたが、比較対象がなかったので価格最適化しませんでした。" & vbCrLf
                    Else
                        ret.setPrice(LowPriceAcceptableOver, GI)
                        ret.Price = getOffPrice(ret.Price)
                        GI.objGoods.ProcRec3 &= "最安値の " & LowPriceAcceptableOver.Price & "+" & LowPriceAcceptableOver.ShippingPrice & "円を対象として、状況３の値下げ金額で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                    End If
                End If
                ' add end
                '　ここから処理Ｂ
            ElseIf isPriceChange AndAlso DateDiff(DateInterval.Day, GI.GoodsRegist.ExhibitDate, Now) >= Environment.CPUnconditionalPeriod * 30 Then
                ' Branch B mirrors branch A, except that its last target is LowPriceGoodOver,
                ' which skips condition-6 offers.
                GI.objGoods.ProcRec3 &= "状況５の長期保存に該当します。（可を除く最安値にする）" & vbCrLf
                If GI.objGoods.Condition = 11 Then
                    If removedOtherSellers.Count = 0 Then
                        GI.objGoods.ProcRec3 &= "新品商品が長期保存でしたが、比較対象がなかったので価格最適化しませんでした。" & vbCrLf
                        Return
                    End If
                    Dim isFindOs As Boolean = False
                    Dim i As Integer
                    For i = 1 To 6
                        For Each objOtherSeller As OtherSeller In removedOtherSellers
                            If objOtherSeller.ConditionSymeren = i Then
                                tempOS = objOtherSeller
                                isFindOs = True
                                Exit For
                            End If
                        Next
                        If isFindOs Then Exit For
                    Next
                    ret.setPrice(tempOS, GI)
                    GI.objGoods.ProcRec3 &= "新品商品が長期保存だったので、新品→ほぼ新品→・・・→可と検索し最初に見つかった金額にし、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                ElseIf GI.objGoods.isFBA Then
                    If removedOtherSellers.Count = 0 Then
                        GI.objGoods.ProcRec3 &= "新品商品が長期保存でしたが、比較対象がなかったので価格最適化しませんでした。" & vbCrLf
                    Else
                        ret.setPrice(IncludeFBALowOtherSeller, GI)
                        GI.objGoods.ProcRec3 &= "比較対象の商品が見つからないので、「価格最適化」対象に自己出品も含めた中で最安値の、" & IncludeFBALowOtherSeller.Price & "+" & IncludeFBALowOtherSeller.ShippingPrice & "円になりました。" & vbCrLf
                    End If
                Else
                    If LowOtherSeller.isAmazon And frmPriceChgMWS.AmazonIgnore = 0 Then
                        setPriceState2(ret, GI)   'アマゾンを除外してないときで、最安値がアマゾンの場合
                    ElseIf removedOtherSellers.Count = 0 Then
                        GI.objGoods.ProcRec3 &= "長期保存でしたが、比較対象がなかったので価格最適化しませんでした。" & vbCrLf
                    Else
                        ret.setPrice(LowPriceGoodOver, GI)
                        ret.Price = getOffPrice(ret.Price)
                        GI.objGoods.ProcRec3 &= "最安値の " & LowPriceGoodOver.Price & "+" & LowPriceGoodOver.ShippingPrice & "円を対象として、状況３の値下げ金額で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                    End If
                End If

                '　ここから処理Ｃ
            Else
                ' State 3: our condition becomes a rank under the CPConditionMatch4 mode and is
                ' compared with offers ranked the same way; CPCondition4 selects the lowest or the
                ' second comparable offer.
                Dim intConditionMatch As Integer
                intConditionMatch = getConvertCondition(Environment.CPConditionMatch4, GI)
                setPriceState3(intConditionMatch, Environment.CPCondition4, GI, ret, LowestOS, intTeika)
            End If


        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange.setStatePrice(状況別価格決定) " & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sums the used, collector and new quantities. Repricing: a total of 1 with own data fetched
    ''' counts as only-one, and so does a total of 2 with a new listing present when an isAmazon
    ''' offer exists and stock is judged absent. First listing: a total of 0, or 1 new listing under
    ''' the same isAmazon condition. Any other case returns False, the Function default. It depends
    ''' on isAmazonStock, so it is meaningful only after stock is judged.
    ''' </summary>
    Public Function isOnlyOne(ByVal GI As GoodsInfo) As Boolean
        If isPriceChange Then
            If GI.GoodsOtherSeller.UsedQuantity + GI.GoodsOtherSeller.CollectorQuantity + GI.GoodsOtherSeller.NewQuantity = 1 AndAlso GI.objGoods.isMyAmazonDataGet Then
                Return True
            ElseIf GI.GoodsOtherSeller.UsedQuantity + GI.GoodsOtherSeller.CollectorQuantity + GI.GoodsOtherSeller.NewQuantity = 2 AndAlso GI.objGoods.isMyAmazonDataGet AndAlso GI.GoodsOtherSeller.NewQuantity > 0 AndAlso Not isAmazonStock Then
                Dim isFind As Boolean
                For Each os As OtherSeller In GI.GoodsOtherSeller.OtherSellers
                    If os.isAmazon Then
                        isFind = True
                        Exit For
                    End If
                Next
                If isFind Then Return True
            End If
        Else
            If GI.GoodsOtherSeller.UsedQuantity + GI.GoodsOtherSeller.CollectorQuantity + GI.GoodsOtherSeller.NewQuantity = 0 Then
                Return True
            ElseIf GI.GoodsOtherSeller.UsedQuantity + GI.GoodsOtherSeller.CollectorQuantity + GI.GoodsOtherSeller.NewQuantity = 1 AndAlso GI.GoodsOtherSeller.NewQuantity > 0 AndAlso Not isAmazonStock Then
                Dim isFind As Boolean
                For Each os As OtherSeller In GI.GoodsOtherSeller.OtherSellers
                    If os.isAmazon Then
                        isFind = True
                        Exit For
                    End If
                Next
                If isFind Then Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' State 2: the base is the price of the first isAmazon or fixed-ID offer in GI's unfiltered
    ''' list, plus PairShippingPrice; it is scaled by a per-condition percentage and reduced by our
    ''' shipping.
    ''' </summary>
    Private Sub setPriceState2(ByVal ret As PriceComment, ByVal GI As GoodsInfo)
        Dim PriceBase As Integer
        Dim objRemoveDummy As OtherSeller
        For Each objOtherSeller As OtherSeller In GI.GoodsOtherSeller.OtherSellers
            If objOtherSeller.isAmazon OrElse objOtherSeller.SellerID = "AN1VRQENFRJN5" Then
                ret.Price = objOtherSeller.Price
                PriceBase = objOtherSeller.Price
                objRemoveDummy = objOtherSeller
                Exit For
            End If
        Next

        ' No such offer, or a zero price: fall back to the outline price on the non-MWS path, then
        ' to AmazonPrice; otherwise keep our current price and stop.
        If PriceBase = 0 Then
            If Not GI.isMWS AndAlso GI.GoodsOutline.Price > 0 Then
                PriceBase = GI.GoodsOutline.Price
            ElseIf AmazonPrice > 0 Then
                PriceBase = AmazonPrice
            Else
                '何もしないで現在価格を使う'add 20200403
                GI.objGoods.ProcRec3 &= "価格最適化判定エラーです。価格最適化を行いません。" & vbCrLf
                If GI.objGoods IsNot Nothing AndAlso GI.objGoods.isMyAmazonDataGet Then
                    ret.Price = GI.objGoods.myAmazonPrice
                    Exit Sub
                ElseIf GI.objGoods IsNot Nothing Then
                    ret.Price = GI.GoodsRegist.CurrentPrice
                    Exit Sub
                Else
                    Throw New System.ApplicationException("GI.GoodsResist is nothing by PriceChange.PriceChange(ByVal GI As GoodsInfo)　Amazon2")
                End If
            End If
        End If

        ' setPrice loads the offer's other fields into ret first; Price is overwritten below.
        ret.setPrice(objRemoveDummy, GI)    '他の値を読み込んでから上書きのため

        Dim BasePrice As Integer = PriceBase + ret.PairShippingPrice

        Dim PriceState2 As Integer
        ' Conditions 5 to 8 use StoreJudge06 to 09, shifted by one; 10 uses StoreJudge10, 11 uses
        ' NewCompare, and any other condition keeps the base. Example: base 2000, condition 6,
        ' StoreJudge07 of 90 gives 1800; with our shipping of 350 the price becomes 1450.
        Select Case GI.GoodsRegist.Condition
            Case 1
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge01 / 100)
            Case 2
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge02 / 100)
            Case 3
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge03 / 100)
            Case 4
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge04 / 100)
            Case 5
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge06 / 100)
            Case 6
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge07 / 100)
            Case 7
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge08 / 100)
            Case 8
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge09 / 100)
            Case 10
                PriceState2 = System.Math.Floor(BasePrice * Environment.StoreJudge10 / 100)
            Case 11
                PriceState2 = System.Math.Floor(BasePrice * frmPriceChgMWS.NewCompare / 100)  'add 20210506
            Case Else
                PriceState2 = BasePrice
        End Select

        ret.Price = PriceState2 - ret.MyShippingPrice
        GI.objGoods.ProcRec3 &= PriceBase & "+0円は、アマゾンと判断されたため、状況２で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
    End Sub

    ''' <summary>
    ''' Applies the same percentage table as setPriceState2 to a given price, without the shipping
    ''' adjustment; used when the comparison offer is new.
    ''' </summary>
    Private Function getPriceState2a(ByVal intBasePrice As Integer, ByVal GI As GoodsInfo) As Integer
        Dim PriceState2 As Integer
        Select Case GI.GoodsRegist.Condition
            Case 1
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge01 / 100)
            Case 2
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge02 / 100)
            Case 3
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge03 / 100)
            Case 4
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge04 / 100)
            Case 5
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge06 / 100)
            Case 6
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge07 / 100)
            Case 7
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge08 / 100)
            Case 8
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge09 / 100)
            Case 10
                PriceState2 = System.Math.Floor(intBasePrice * Environment.StoreJudge10 / 100)
            Case 11
                PriceState2 = System.Math.Floor(intBasePrice * frmPriceChgMWS.NewCompare / 100)  'add 20210506
            Case Else
                PriceState2 = intBasePrice
        End Select
        Return PriceState2
    End Function

    ''' <summary>
    ''' Turns our registered condition into a rank where lower is better. Offers are ranked by
    ''' ConvertOtherCondition with an identical table, so equal conditions get equal ranks. Mode 0
    ''' ranks 1 to 3 and 5 to 7 all as 5; mode 1 ranks only 1 and 5 higher, as 3; mode 2 also puts
    ''' 10 and 11 at 5; other modes give 3, 4, 5 and 6 to the four grades. A condition outside these
    ''' cases returns 0.
    ''' </summary>
    Private Shared Function getConvertCondition(ByVal conditionMatch As Integer, ByVal objGoodsInfo As GoodsInfo) As Integer
        '第状況３の比較状態によって、コンディションを変換する。
        '  その結果、戻り値の数字が小さい程良い状態になる。
        '  　●なお、変換には第状況２も考慮しており、状況２で置き換わるコンディションは全く同レベルと扱っている。

        If conditionMatch = 0 Then  '全てのコンディションと比較&&自分とその上で金額高い時は引き下げすることで確定
            Select Case objGoodsInfo.GoodsRegist.Condition
                Case 1, 5
                    getConvertCondition = 5
                Case 2, 6
                    getConvertCondition = 5
                Case 3, 7
                    getConvertCondition = 5
                Case 4, 8
                    getConvertCondition = 6
                Case 10 'コレクター                  'add 2020/05/16
                    getConvertCondition = 2         'change 2020/05/16 5
                Case 11
                    getConvertCondition = 1         'add 2020/05/16
            End Select
        ElseIf conditionMatch = 1 Then  '自分とその上だけ比べる
            Select Case objGoodsInfo.GoodsRegist.Condition
                Case 1, 5
                    getConvertCondition = 3
                Case 2, 6
                    getConvertCondition = 5                'add 2020/05/16  
                Case 3, 7
                    getConvertCondition = 5                'change 2020/05/16  4
                Case 4, 8
                    getConvertCondition = 6                 'add 2020/05/16    
                Case 10 'コレクター   
                    getConvertCondition = 2         'change 2020/05/16 5
                Case 11
                    getConvertCondition = 1         'add 2020/05/16
            End Select
        ElseIf conditionMatch = 2 Then
            Select Case objGoodsInfo.GoodsRegist.Condition
                Case 1, 5
                    getConvertCondition = 5
                Case 2, 6
                    getConvertCondition = 5                  'add 2020/05/16
                Case 3, 7
                    getConvertCondition = 5                  'add 2020/05/16
                Case 4, 8
                    getConvertCondition = 6                  'add 2020/05/16
                Case 10 'コレクター   
                    getConvertCondition = 5
                Case 11
                    getConvertCondition = 5
            End Select
        Else
            Select Case objGoodsInfo.GoodsRegist.Condition
                Case 1, 5
                    getConvertCondition = 3
                Case 2, 6
                    getConvertCondition = 4
                Case 3, 7
                    getConvertCondition = 5
                Case 4, 8
                    getConvertCondition = 6
                Case 10 'コレクター   
                    getConvertCondition = 2         'change 2020/05/16 5
                Case 11
                    getConvertCondition = 1         'add 2020/05/16
            End Select
        End If
    End Function

    ''' <summary>
    ''' Ranks an offer's ConditionAmazon with the same table getConvertCondition uses for our own
    ''' condition.
    ''' </summary>
    Private Function ConvertOtherCondition(ByVal conditionMatch As Integer, ByVal other As OtherSeller) As Integer

        If conditionMatch = 0 Then  '全てのコンディションと比較&&自分とその上で金額高い時は引き下げすることで確定
            Select Case other.ConditionAmazon
                Case 1, 5
                    ConvertOtherCondition = 5
                Case 2, 6
                    ConvertOtherCondition = 5
                Case 3, 7
                    ConvertOtherCondition = 5
                Case 4, 8
                    ConvertOtherCondition = 6
                Case 10 'コレクター
                    ConvertOtherCondition = 2       'change 2020/05/16 5
                Case 11
                    ConvertOtherCondition = 1       'add 2020/05/16
            End Select
        ElseIf conditionMatch = 1 Then    '自分とその上だけ比べる
            Select Case other.ConditionAmazon
                Case 1, 5
                    ConvertOtherCondition = 3
                Case 2, 6
                    ConvertOtherCondition = 5                  'change 2020/05/16  4
                Case 3, 7
                    ConvertOtherCondition = 5                  'change 2020/05/16  4
                Case 4, 8
                    ConvertOtherCondition = 6                  'add 2020/05/16 4  
                Case 10 'コレクター   
                    ConvertOtherCondition = 2        'change 2020/05/16  5
                Case 11
                    ConvertOtherCondition = 1       'add 2020/05/16
            End Select
        ElseIf conditionMatch = 2 Then
            Select Case other.ConditionAmazon
                Case 1, 5
                    ConvertOtherCondition = 5                  'add 2020/05/16
                Case 2, 6
                    ConvertOtherCondition = 5                  'add 2020/05/16
                Case 3, 7
                    ConvertOtherCondition = 5                  'change 2020/05/16
                Case 4, 8
                    ConvertOtherCondition = 6                  'change 2020/05/16
                Case 10 'コレクター   
                    ConvertOtherCondition = 5
                Case 11
                    ConvertOtherCondition = 5
            End Select
        Else
            Select Case other.ConditionAmazon
                Case 1, 5
                    ConvertOtherCondition = 3  'change 2020/05/16　1
                Case 2, 6
                    ConvertOtherCondition = 4   'change 2020/05/16 2
                Case 3, 7
                    ConvertOtherCondition = 5    'change 2020/05/16 3
                Case 4, 8
                    ConvertOtherCondition = 6  'change 2020/05/16 4
                Case 10 'コレクター   
                    ConvertOtherCondition = 2       'change 2020/05/16 5
                Case 11
                    ConvertOtherCondition = 1
            End Select
        End If
    End Function

    ''' <summary>
    ''' Picks a comparison offer from the sorted pool and prices against it; with none, it falls
    ''' back to offers in neighbouring conditions. myCondition is our rank, and LowestOrSecond 1
    ''' means the lowest comparable offer; any other value means the second.
    ''' </summary>
    Private Sub setPriceState3(ByVal myCondition As Integer, ByVal LowestOrSecond As Integer, ByVal GI As GoodsInfo, ByVal ret As PriceComment, ByVal LowestOS As OtherSeller, ByVal intTeika As Integer)
        Dim tempOS As OtherSeller
        Dim blnFindSame As Boolean = False

        Dim blnSetPriceSecond As Boolean = False, blnSetPriceLowest As Boolean = False
        Dim isSetSamePrice As Boolean = False
        Dim oOtherSellerUp As OtherSeller = Nothing     '上コンディションの最安値
        Dim oOtherSellerDown As OtherSeller = Nothing     '下コンディションの最安値
        Dim oOtherSellerDownHigh As OtherSeller = Nothing     '下コンディションの最高値
        Dim useDefaultPrice As Boolean = False

        ' An offer is comparable when its rank is not worse than ours. Example with our rank 5 and
        ' pool [A rank 6 at 900, B rank 5 at 1000, C rank 3 at 1100]: lowest mode picks B; second
        ' mode marks B and picks C.
        For Each objOtherSeller As OtherSeller In removedOtherSellers
            If ConvertOtherCondition(Environment.CPConditionMatch4, objOtherSeller) <= myCondition Then    'イコール'＜
                If blnFindSame Then
                    ' A comparable isAmazon or fixed-ID offer, with AmazonIgnore 0, is priced by
                    ' state 2 right here. In the second-offer case its Price is overwritten with
                    ' that result, which changes the shared offer object as well.
                    If (objOtherSeller.isAmazon OrElse objOtherSeller.SellerID = "AN1VRQENFRJN5") And frmPriceChgMWS.AmazonIgnore = 0 Then
                        setPriceState2(ret, GI)
                        tempOS = objOtherSeller
                        tempOS.Price = ret.Price
                    Else
                        tempOS = objOtherSeller
                    End If
                    blnSetPriceSecond = True
                    Exit For
                End If

                If LowestOrSecond = 1 Then '最安値
                    If (objOtherSeller.isAmazon OrElse objOtherSeller.SellerID = "AN1VRQENFRJN5") And frmPriceChgMWS.AmazonIgnore = 0 Then
                        setPriceState2(ret, GI)
                        tempOS = objOtherSeller
                    Else
                        tempOS = objOtherSeller
                    End If
                    blnSetPriceLowest = True
                    Exit For
                Else
                    blnFindSame = True
                End If

            End If

            ' The first, and so cheapest, offer with a better Symeren condition than ours.
            If objOtherSeller.ConditionSymeren < GI.GoodsRegist.getSymerenCondition AndAlso oOtherSellerUp Is Nothing Then
                oOtherSellerUp = objOtherSeller
            End If

            ' Among worse-condition offers, oOtherSellerDown starts at the first one and moves to
            ' a later one with better condition and higher total. oOtherSellerDownHigh follows
            ' each worse offer until an upper offer is seen, then only moves to one with better
            ' condition and lower total. Only offers scanned before the loop exits count.
            If objOtherSeller.ConditionSymeren > GI.GoodsRegist.getSymerenCondition Then
                If oOtherSellerDown Is Nothing Then
                    oOtherSellerDown = objOtherSeller
                End If
                If Not oOtherSellerDown Is Nothing AndAlso oOtherSellerDown.ConditionSymeren > objOtherSeller.ConditionSymeren AndAlso objOtherSeller.Totalprice > 0 AndAlso oOtherSellerDown.Totalprice > 0 AndAlso objOtherSeller.Totalprice > oOtherSellerDown.Totalprice Then
                    oOtherSellerDown = objOtherSeller
                End If
                If oOtherSellerUp Is Nothing Then
                    oOtherSellerDownHigh = objOtherSeller
                End If
                If Not oOtherSellerDownHigh Is Nothing AndAlso oOtherSellerDownHigh.ConditionSymeren > objOtherSeller.ConditionSymeren AndAlso objOtherSeller.Totalprice > 0 AndAlso oOtherSellerDownHigh.Totalprice > 0 AndAlso objOtherSeller.Totalprice < oOtherSellerDownHigh.Totalprice Then
                    oOtherSellerDownHigh = objOtherSeller
                End If
            End If
            ' tempOS ends as the last scanned offer; when no target is found, that is the last
            ' offer in the pool.
            tempOS = objOtherSeller
        Next objOtherSeller

        ' Empty pool: the fallback offer is used, with a minimum of teika, or 5000 without teika.
        ' Example: teika 0 and a fallback at 3000 give 5000 with useDefaultPrice; teika 4000 and a
        ' fallback at 3500 give 4000 with isSetSamePrice. The offer's own Price is overwritten.
        If removedOtherSellers.Count = 0 And tempOS Is Nothing AndAlso LowestOS IsNot Nothing Then
            tempOS = LowestOS
            If intTeika = 0 Then
                intTeika = 5000
                If tempOS.Price < intTeika Then
                    tempOS.Price = intTeika
                    useDefaultPrice = True
                End If
            Else
                If tempOS.Price < intTeika Then
                    tempOS.Price = intTeika
                    isSetSamePrice = True
                End If
            End If
        End If


        If blnSetPriceSecond Or blnSetPriceLowest Then
            ' A target in ConditionSymeren 1, while we are not condition 11, is priced by the
            ' state 2 percentage; any other non-isAmazon target gets the off-price rule. An
            ' isAmazon target was already priced inside the loop.
            If Not (tempOS.isAmazon OrElse tempOS.SellerID = "AN1VRQENFRJN5") AndAlso tempOS.ConditionSymeren = 1 AndAlso GI.objGoods.Condition <> 11 Then
                ret.setPrice(tempOS, GI)
                ret.Price = getPriceState2a(ret.Price, GI)
                If blnSetPriceSecond Then
                    GI.objGoods.ProcRec3 &= "２番手の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円が新品だったので、状況２で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                Else
                    GI.objGoods.ProcRec3 &= "最安値の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円が新品だったので、状況２で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                End If
            ElseIf Not (tempOS.isAmazon OrElse tempOS.SellerID = "AN1VRQENFRJN5") Then
                ret.setPrice(tempOS, GI)
                ret.Price = getOffPrice(ret.Price)
                If blnSetPriceSecond Then
                    GI.objGoods.ProcRec3 &= "２番手の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円を対象として、状況３で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                Else
                    GI.objGoods.ProcRec3 &= "最安値の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円を対象として、状況３で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                End If
            End If
        Else
            GI.objGoods.ProcRec3 = GI.objGoods.ProcRec3 & "同一コンディション内に価格最適化の対象となる他者商品が見つかりませんでした。　FBAのみ：" & IIf(frmPriceChgMWS.isFBAOnly, "チェックあり", "チェックなし") & "　／　状況３：" & IIf(Environment.CPCondition4 = 1, "最安値", "２番手") & vbCrLf
            ' No target: the rest of this branch looks for another basis, and isNotCompare stays
            ' True unless a first-listing path clears it.
            ret.isNotCompare = True       '確認チェック２
            'FBAのみチェックかつ自己出品がFBA出品あつかいの時、FBA出品は価格を変えないため、FBA以外の出品がない場合
            'FBA全体下限価格＞FBA以外商品の価格決定　%であげる →　自己出品がFBA商品のアマゾンカ゛ート価格ならそのままにする。
            If frmPriceChgMWS.isFBAOnly And GI.objGoods.isFBA And frmPriceChgMWS.isNotFBAOnly Then
                ' FBA-only fallback: without a snapshot the price stays; otherwise the snapshot
                ' offer's price is raised by NotFBAOnly percent, so 2000 with 10 becomes 2200.
                If IncludeFBALowOtherSeller Is Nothing Then
                    ret.isNotPriceChange = True
                    ret.Price = ret.Price
                    GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品やコンディション違いの価格情報が見つからないので、価格最適化をおこないません。確認チェック２" & vbCrLf
                    GI.objGoods.strNoCompare = "×"           'add　20190510
                Else
                    ret.setPrice(IncludeFBALowOtherSeller, GI)
                    ret.Price = ret.Price * (1 + frmPriceChgMWS.NotFBAOnly / 100)
                    GI.objGoods.ProcRec3 &= vbCrLf & "比較対象の商品が見つからないので、「価格最適化」対象に自己出品も含めた中で最安値の、" & IncludeFBALowOtherSeller.Price & "+" & IncludeFBALowOtherSeller.ShippingPrice & "円から設定した％で値上げし、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。確認チェック２" & vbCrLf
                    If Not (isPriceChange) Then
                        ret.isNotCompare = False
                    End If
                End If
            Else
                ' The paths below run only for a first listing; repricing continues at the
                ' neighbouring-condition fallback further down.
                If Not (isPriceChange) Then
                    If UtilSymeren.isBook(GI) Then
                        If GI.objGoods.Condition = 11 Then
                            GI.objGoods.ProcRec3 &= vbCrLf & "本で新品と判断されたので、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                        Else
                            If removedOtherSellers.Count = 0 Then
                                ' If the caller's condition text lacks 可 and the fallback offer is
                                ' condition 6, its price is first raised by 10 percent, so 1000
                                ' becomes 1100. The 5000 default is kept as is and flagged with
                                ' status AdoptDefaultPrice.
                                If Not (conditionSymerenSetting Is Nothing) AndAlso tempOS.ConditionSymeren = 6 AndAlso conditionSymerenSetting.Contains("可") = False AndAlso useDefaultPrice = False Then
                                    tempOS.Price *= 1.1
                                    ret.setPrice(tempOS, GI)
                                ElseIf useDefaultPrice Then
                                    ret.Price = tempOS.Price
                                    ret.status = "AdoptDefaultPrice"
                                Else
                                    ret.setPrice(tempOS, GI)
                                End If
                            End If
                            ' The book path applies the off-price rule unless the default price
                            ' was used; the non-book path below does not apply it.
                            If Not (useDefaultPrice) Then ret.Price = getOffPrice(ret.Price)
                            If isSetSamePrice Then
                                GI.objGoods.ProcRec3 &= "出品段階で比較対象が無かったので、定価を対象に状況３で価格最適化を行い、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            ElseIf useDefaultPrice Then
                                GI.objGoods.ProcRec3 &= "出品段階で比較対象が無かったので、基準価格5000円を対象に価格最適化を行い、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            Else
                                GI.objGoods.ProcRec3 &= "価格最適化の対象となる出品がなかったので、現在出品されている商品の最安値" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            End If
                        End If
                    ElseIf Not (tempOS Is Nothing) Then
                        '可を出品したときの2番乗り対策、マージ期間に可を戦わせない。
                        If removedOtherSellers.Count = 0 Then
                            If Not (conditionSymerenSetting Is Nothing) AndAlso tempOS.ConditionSymeren = 6 AndAlso conditionSymerenSetting.Contains("可") = False AndAlso useDefaultPrice = False Then
                                tempOS.Price *= 1.1
                                ret.setPrice(tempOS, GI)
                            ElseIf useDefaultPrice Then
                                ret.Price = tempOS.Price
                                ret.status = "AdoptDefaultPrice"
                            Else
                                ret.setPrice(tempOS, GI)
                            End If
                            If isSetSamePrice Then
                                GI.objGoods.ProcRec3 &= "出品段階で比較対象が無かったので、定価を対象に状況３で価格最適化を行い、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            ElseIf useDefaultPrice Then
                                GI.objGoods.ProcRec3 &= "出品段階で比較対象が無かったので、基準価格5000円を対象に価格最適化を行い、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            Else
                                GI.objGoods.ProcRec3 &= "価格最適化の対象となる出品がなかったので、現在出品されている商品の最安値" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            End If
                        Else
                            ' Non-empty pool but no target: tempOS is the last offer scanned, and
                            ' the state 2 percentage is applied to its price.
                            ret.setPrice(tempOS, GI)
                            ret.Price = getPriceState2a(ret.Price, GI)
                            GI.objGoods.ProcRec3 &= "比較対象商品内で最高値の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円を基準に、状況２の比率で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                        End If
                    End If
                    If Not (isPriceChange) Then
                        ret.isNotCompare = False
                    End If

                Else
                    ' Repricing with no target. With both neighbours, the price is the midpoint of
                    ' their totals less our shipping: totals 1200 and 2000 give 1600, and with
                    ' shipping 350 the price is 1250.
                    If (Not (oOtherSellerDownHigh Is Nothing) AndAlso Not (oOtherSellerUp Is Nothing)) Then
                        ret.setPrice(oOtherSellerDownHigh, GI)
                        ret.Price = CInt((oOtherSellerDownHigh.Totalprice + oOtherSellerUp.Totalprice) / 2) - ret.MyShippingPrice
                        GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品が見つからないので、自分より上のコンディションの最安値と、それ未満の金額の自分より下のコンディションの最高値の平均値に価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf

                    ElseIf (Not (oOtherSellerDownHigh Is Nothing)) AndAlso oOtherSellerDownHigh.Totalprice > (ret.Price + ret.MyShippingPrice) Then
                        ' With only the lower-condition offer found here, its price is taken when
                        ' its total exceeds our current total.
                        ret.setPrice(oOtherSellerDownHigh, GI)
                        GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品が見つからず、自分より下のコンディションの最高値の方が高かったので、その価格に価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf

                    Else
                        ' Only an upper-condition offer, with isUpConditionOnly on: its total less
                        ' UpConditionOnlyPercent, less our shipping; 2000 at 10 percent with
                        ' shipping 350 gives 1450.
                        If oOtherSellerDownHigh Is Nothing AndAlso oOtherSellerDownHigh Is Nothing AndAlso Not oOtherSellerUp Is Nothing AndAlso frmPriceChgMWS.isUpConditionOnly Then    'add 20210624
                            ret.setPrice(oOtherSellerUp, GI)
                            ret.Price = CInt(oOtherSellerUp.Totalprice * ((100 - frmPriceChgMWS.UpConditionOnlyPercent) / 100)) - ret.MyShippingPrice
                            GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品が見つからないので、自分より上のコンディションの最安値から％引きに価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                        ElseIf Not (oOtherSellerDownHigh Is Nothing) AndAlso oOtherSellerUp Is Nothing AndAlso frmPriceChgMWS.isDownConditionOnly Then    'add 20190926
                            ' Only a lower-condition offer, with isDownConditionOnly on.
                            ret.setPrice(oOtherSellerDownHigh, GI)
                            ' One percent of the price after setPrice, at least 1; a price of 1234
                            ' gives 12.
                            Dim downPrice As Integer = (ret.Price / 100 * 1)       '1%下げる
                            If downPrice < 1 Then downPrice = 1
                            ' Let d be the price after the one-percent cut. If d is below the
                            ' lower offer's total plus 100, or below 1.5 times that total, the
                            ' price is lifted away from it. The inner test reduces to whether the
                            ' total exceeds 200: a total of 1000 gives 1500 less shipping, and a
                            ' total of 150 gives 250 less shipping. Otherwise the price is simply
                            ' d.
                            If oOtherSellerDownHigh.Totalprice + 100 > (ret.Price - downPrice) Then
                                If oOtherSellerDownHigh.Totalprice + 100 - (ret.Price - downPrice) < oOtherSellerDownHigh.Totalprice * 1.5 - (ret.Price - downPrice) Then
                                    ret.Price = (oOtherSellerDownHigh.Totalprice * 1.5) - ret.MyShippingPrice
                                Else
                                    ret.Price = oOtherSellerDownHigh.Totalprice + 100 - ret.MyShippingPrice
                                End If
                                GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品が見つかりませんが、値下げ後の価格が自分より下のコンディションに近すぎるため、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            ElseIf oOtherSellerDownHigh.Totalprice * 1.5 > (ret.Price - downPrice) Then
                                If oOtherSellerDownHigh.Totalprice + 100 - (ret.Price - downPrice) < oOtherSellerDownHigh.Totalprice * 1.5 - (ret.Price - downPrice) Then
                                    ret.Price = (oOtherSellerDownHigh.Totalprice * 1.5) - ret.MyShippingPrice
                                Else
                                    ret.Price = oOtherSellerDownHigh.Totalprice + 100 - ret.MyShippingPrice
                                End If
                                GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品が見つかりませんが、値下げ後の価格が自分より下のコンディションに近すぎるため、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            Else
                                ret.Price = ret.Price - downPrice
                                GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品が見つからないので、現在価格から1%値下げして、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                            End If
                        Else
                            ' No basis at all: the price stays and strNoCompare is marked.
                            ret.isNotPriceChange = True
                            ret.Price = ret.Price
                            GI.objGoods.ProcRec3 &= vbCrLf & "価格最適化の対象となる他者商品やコンディション違いの価格情報が見つからないので、価格最適化をおこないません。確認チェック３" & vbCrLf
                            GI.objGoods.strNoCompare = "×"           'add　20190510

                        End If
                    End If
                    ' isLimitOver is set for every repricing run that reaches this fallback.
                    GI.objGoods.isLimitOver = True

                End If

            End If
        End If
        ' Final check after any state-3 result: an upper-condition offer whose total is at or
        ' below ours is undercut, using the state 2 percentage if it is new and the off-price rule
        ' otherwise.
        If Not (oOtherSellerUp Is Nothing) AndAlso oOtherSellerUp.Price + oOtherSellerUp.ShippingPrice <= ret.Price + ret.MyShippingPrice Then
            tempOS = oOtherSellerUp
            If tempOS.ConditionSymeren = 1 Then
                ret.isNotPriceChange = False
                ret.setPrice(tempOS, GI)
                ret.Price = getPriceState2a(ret.Price, GI)
                GI.objGoods.ProcRec3 &= vbCrLf & "自分より上のコンディションの最安値の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円が新品だったので、状況２で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
            Else
                ret.isNotPriceChange = False
                ret.setPrice(tempOS, GI)
                ret.Price = getOffPrice(ret.Price)
                GI.objGoods.ProcRec3 &= vbCrLf & "自分より上のコンディションの最安値の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円の方が自分より安かったので、状況３で価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
            End If
            GI.objGoods.isLimitOver = True
        ElseIf Not (oOtherSellerDown Is Nothing) AndAlso oOtherSellerDown.Totalprice > ret.Price + ret.MyShippingPrice Then
            ' Otherwise, a lower-condition offer dearer than our total, and cheaper than any upper
            ' offer, lifts our price to its own, unless we are a new item shipped at the book
            ' rate; isLimitOver is set even in that skipped case.
            If oOtherSellerUp Is Nothing OrElse (Not (oOtherSellerUp Is Nothing) AndAlso oOtherSellerUp.Totalprice > oOtherSellerDown.Totalprice) Then
                If GI.objGoods.Condition = 11 AndAlso GI.objGoods.Haisouryou = UtilSymeren.SouryouBook Then
                    'nop
                Else
                    ret.isNotPriceChange = False
                    tempOS = oOtherSellerDown
                    ret.setPrice(tempOS, GI)
                    GI.objGoods.ProcRec3 &= vbCrLf & "自分より下のコンディションの最安値の " & tempOS.Price & "+" & tempOS.ShippingPrice & "円の方が自分より高かったので、その金額に価格最適化し、" & ret.Price & "+" & ret.MyShippingPrice & "円になりました。" & vbCrLf
                End If
            End If
            GI.objGoods.isLimitOver = True
        End If
    End Sub
    ''' <summary>
    ''' Shared discount rule; yen takes priority over percent. Example: 1000 with OffEn 10 gives
    ''' 990, and with OffP 3 gives 970, rounded to an Integer on return.
    ''' </summary>
    Private Function getOffPrice(ByVal Price As Integer) As Integer
        If Environment.isOffEn Then
            Return Price - Environment.OffEn
        ElseIf Environment.isOffP Then
            Return Price * (1 - Environment.OffP / 100)
        Else
            Return Price
        End If
    End Function

    ''' <summary>
    ''' Drops offers whose total lies more than 2.5 population standard deviations from the mean,
    ''' expressed as a score outside 25 to 75.
    ''' </summary>
    Private Sub ExtremeExcept(GI As GoodsInfo)

        Try
            Dim totalPriceAll As Long
            Dim averagePrice As Double
            Dim dispersionPrice As Double
            Dim standardScore As Double

            Dim CountWork As Integer = removedOtherSellers.Count
            If Environment.CPSecandPriceChkFlg AndAlso CountWork > 0 Then

                For Each objOtherSeller As OtherSeller In removedOtherSellers
                    totalPriceAll += objOtherSeller.Totalprice
                Next
                averagePrice = totalPriceAll / CountWork

                For Each objOtherSeller As OtherSeller In removedOtherSellers
                    dispersionPrice += (averagePrice - objOtherSeller.Totalprice) ^ 2
                Next
                ' Population deviation. For one outlier among n otherwise equal offers, the score
                ' reaches 50 plus 10 times the square root of n minus 1, so fewer than eight
                ' offers never fall outside the band. Example: seven at 1000 and one at 5000 give
                ' mean 1500, deviation about 1323 and score about 76.5, so 5000 is dropped.
                dispersionPrice = Math.Sqrt(dispersionPrice / CountWork)

                Dim removed As New ArrayList

                For i As Integer = 0 To removedOtherSellers.Count - 1
                    Dim objOthetSeller As OtherSeller = removedOtherSellers(i)
                    ' When all totals are equal, every score is 50 and nothing is removed.
                    If dispersionPrice <> 0 Then
                        standardScore = 50 + 10 * (objOthetSeller.Totalprice - averagePrice) / dispersionPrice
                    Else
                        standardScore = 50
                    End If

                    If standardScore < 25 Or standardScore > 75 Then
                        removed.Add(objOthetSeller)
                    End If
                Next

                If removed.Count > 0 Then
                    For Each objOhterSeller As OtherSeller In removed
                        ' isAmazon and fixed-ID offers are not removed by this pass, even when
                        ' they score outside the band.
                        If Not objOhterSeller.isAmazon AndAlso objOhterSeller.SellerID <> "AN1VRQENFRJN5" Then
                            GI.objGoods.ProcRec2 &= objOhterSeller.Price & "+" & objOhterSeller.ShippingPrice & "円" & " " & "(評価数" & objOhterSeller.Feedback & ") は、" & "相場から外れた、極端な価格なので無視されました。" & vbCrLf
                            removedOtherSellers.Remove(objOhterSeller)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange.ExtremeExcept(極端除外１)" + vbCrLf + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Compares the ends of the pool with their neighbours. With more than two offers, the first
    ''' goes if its total is under half the second's, and the last goes if it is over twice the one
    ''' before it, provided more than two would remain. Example totals 400, 1000, 1100, 2500: 400
    ''' goes (ratio 0.4), then 2500 goes (ratio about 2.27).
    ''' </summary>
    Private Sub ExtremeExcept2(GI As GoodsInfo)
        Try
            If Environment.CPSecandPriceChkFlg Then
                Dim removed As New ArrayList
                For i As Integer = 0 To removedOtherSellers.Count - 1
                    Dim objOthetSeller As OtherSeller = removedOtherSellers(i)
                    If i = 0 AndAlso removedOtherSellers.Count > 2 Then
                        If removedOtherSellers(i).totalprice / removedOtherSellers(i + 1).totalprice < 0.5 Then removed.Add(objOthetSeller)
                    End If
                    ' The count subtracts the offer already marked at the low end, so a pool of
                    ' three whose first was marked cannot also lose its last.
                    If i = removedOtherSellers.Count - 1 AndAlso removedOtherSellers.Count - removed.Count > 2 Then
                        If removedOtherSellers(i).totalprice / removedOtherSellers(i - 1).totalprice > 2 Then removed.Add(objOthetSeller)
                    End If
                Next
                If removed.Count > 0 Then
                    For Each objOhterSeller As OtherSeller In removed
                        If Not objOhterSeller.isAmazon AndAlso objOhterSeller.SellerID <> "AN1VRQENFRJN5" Then
                            GI.objGoods.ProcRec2 &= objOhterSeller.Price & "+" & objOhterSeller.ShippingPrice & "円" & " " & "(評価数" & objOhterSeller.Feedback & ") は、一番近い価格から2倍以上の価格差がある、極端な価格なので除外されました。" & vbCrLf
                            removedOtherSellers.Remove(objOhterSeller)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange.ExtremeExcept2(極端除外２) " & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Trims from both ends inward against the item's own ceiling and floor while more than two
    ''' offers would remain.
    ''' </summary>
    Private Sub ExtremeExcept3(GI As GoodsInfo)
        Try
            If removedOtherSellers.Count = 0 Then
                Exit Sub
            End If
            If Environment.CPSecandPriceChkFlg Then
                Dim removed As New ArrayList
                Dim msg As String = ""
                Dim highFlg As Boolean
                Dim lowFlg As Boolean
                Dim i As Integer = removedOtherSellers.Count - 1
                Dim j As Integer = 0
                ' Each pass tests the current top (i) and bottom (j) once and stops when neither
                ' moved; i > j keeps them from crossing. Offers that would leave two or fewer are
                ' kept and noted in msg. Example: ceiling 3000, floor 500, totals 300, 800, 1200,
                ' 3500, 4000: 4000 and 300 go first, then 3500, then 1200 and 800 end the loop.
                Do
                    If GI.GoodsRegist.HighPrice > 0 AndAlso (removedOtherSellers(i).totalprice > GI.GoodsRegist.HighPrice) AndAlso i > j Then
                        ' The remaining count subtracts every offer already marked, including
                        ' isAmazon ones that are kept in the end.
                        If (removedOtherSellers.Count - removed.Count) > 2 Then
                            removed.Add(removedOtherSellers(i))
                        Else
                            msg &= removedOtherSellers(i).Price & "+"
                            msg &= removedOtherSellers(i).ShippingPrice
                            msg &= "円は個別商品の上限以上の価格でしたが、除外後の他出品が2個以下になったので除外されませんでした。" & vbCrLf
                        End If
                        i -= 1
                        highFlg = False
                    Else
                        highFlg = True
                    End If
                    If GI.GoodsRegist.LowPrice > 0 AndAlso (removedOtherSellers(j).totalprice < GI.GoodsRegist.LowPrice) AndAlso i > j Then
                        If (removedOtherSellers.Count - removed.Count) > 2 Then
                            removed.Add(removedOtherSellers(j))
                        Else
                            msg &= removedOtherSellers(j).Price & "+"
                            msg &= removedOtherSellers(j).ShippingPrice
                            msg &= "円は個別商品の下限以下の価格でしたが、除外後の他出品が2個以下になったので除外されませんでした。" & vbCrLf
                        End If
                        j += 1
                        lowFlg = False
                    Else
                        lowFlg = True
                    End If
                Loop Until (lowFlg AndAlso highFlg)
                ' Marked isAmazon and fixed-ID offers stay in the pool and are reported as kept.
                If removed.Count > 0 Then
                    For Each objOhterSeller As OtherSeller In removed
                        If Not objOhterSeller.isAmazon AndAlso objOhterSeller.SellerID <> "AN1VRQENFRJN5" Then
                            GI.objGoods.ProcRec2 &= objOhterSeller.Price & "+" & objOhterSeller.ShippingPrice & "円" & " " & "(評価数" & objOhterSeller.Feedback & ") は" & "個別商品の下限以下、又は、上限以上の価格なので除外されました。" & vbCrLf
                            removedOtherSellers.Remove(objOhterSeller)
                        Else
                            GI.objGoods.ProcRec2 &= objOhterSeller.Price & "+" & objOhterSeller.ShippingPrice & "円" & " " & "(評価数" & objOhterSeller.Feedback & ") は" & "個別商品の下限以下、又は、上限以上の価格でしたが、アマゾン出品と判断されたので除外されませんでした。" & vbCrLf
                        End If
                    Next
                End If
                GI.objGoods.ProcRec2 &= msg
            End If
        Catch ex As Exception
            Throw New System.ApplicationException("PriceChange.PriceChange.ExtremeExcept3(極端除外３) " & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Works on a copy of GI's unfiltered list but removes its finds from the working pool;
    ''' ArrayList.Remove does nothing for an offer that is already gone.
    ''' </summary>
    Private Sub ExtremeExcept4(ByVal GI As GoodsInfo)
        If Environment.CPSecandPriceChkFlg Then
            Dim removed As New ArrayList
            Dim OtherSellers As List(Of OtherSeller) = New List(Of OtherSeller)(GI.GoodsOtherSeller.OtherSellers)
            SetExtremePrice(OtherSellers, removed)
            For Each objOhterSeller As OtherSeller In removed
                If Not objOhterSeller.isAmazon AndAlso objOhterSeller.SellerID <> "AN1VRQENFRJN5" Then
                    Dim s As String
                    s = objOhterSeller.Price & "+" & objOhterSeller.ShippingPrice & "円" & " " & "(評価数" & objOhterSeller.Feedback & ") は、"
                    s &= "最安値から1、２、３個まで比べた時に、極端に差額があるので除外されました。" & vbCrLf
                    GI.objGoods.ProcRec2 &= s
                    removedOtherSellers.Remove(objOhterSeller)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checks the gaps between the first three entries of the given list: step 1 compares positions
    ''' 0 and 1, and step 2 compares positions 1 and 2. The threshold is 500 plus 500 per whole
    ''' thousand of the cheaper total. A gap at step 1 marks position 0; a gap at step 2 marks
    ''' positions 1 and 0.
    ''' </summary>
    Private Sub SetExtremePrice(ByVal originalOtherSellers As List(Of OtherSeller), ByVal removes As ArrayList)
        Dim iNo As Integer

        For iNo = 1 To 2    '１位の間違いは余り排除しません。（2位〆のイメージからのどんでん返り防止の為）
            Dim intCount As Integer = originalOtherSellers.Count
            If intCount < iNo + 1 Then
                Exit Sub
            End If
            Dim iPriceNo1 As Decimal = originalOtherSellers.Take(iNo).LastOrDefault.Totalprice   '１順位の金額
            Dim iPriceNo2 As Decimal = originalOtherSellers.Skip(iNo).Take(1).FirstOrDefault.Totalprice   '２順位の金額

            ' Decimal.ToInt32 truncates toward zero, so a total of 1800 gives 1 and a threshold of
            ' 1000.
            Dim I As Decimal = Decimal.ToInt32(iPriceNo1 / 1000) * 500 + 500   'change

            ' Example totals 1000, 1200, 2500: the step 1 gap of 200 is under 1000; the step 2 gap
            ' of 1300 reaches 1000, so the first two are marked.
            If iPriceNo2 - iPriceNo1 >= I Then
                removes.Add(originalOtherSellers(iNo - 1))
                '２番に挟まっている事を確認
                If iNo <> 2 Then
                    Exit For
                End If
                ' Here iNo is 2, so both offers below the gap are marked; the lower one is found
                ' through iNo - 2.
                removes.Add(originalOtherSellers(iNo - 2))
                Exit Sub
            End If
        Next iNo
    End Sub

    ''' <summary>
    ''' Stock is decided by the first isAmazon offer alone; with none, it counts as absent. Longer
    ''' delays need a lower JudgeNoStock to count as absent: up to 24 hours is in stock, up to 48 is
    ''' out from 6, up to 96 from 5, up to 120 from 4, up to 168 from 3, up to 192 from 2, up to 336
    ''' from 1, and anything longer is out. Example: 100 hours is out with JudgeNoStock 4 and in
    ''' with 3.
    ''' </summary>
    Private Sub StockMWS(ByVal OtherSellers As List(Of OtherSeller))
        isAmazonStock = False
        For Each objOtherSeller As OtherSeller In OtherSellers
            If objOtherSeller.isAmazon Then
                isAmazonStock = True
                AmazonPrice = objOtherSeller.Price
                If objOtherSeller.MinimumHours <= 24 Then
                    isAmazonStock = True
                ElseIf objOtherSeller.MinimumHours <= 48 Then
                    If Environment.JudgeNoStock >= 6 Then
                        isAmazonStock = False
                    End If
                ElseIf objOtherSeller.MinimumHours <= 96 Then
                    If Environment.JudgeNoStock >= 5 Then
                        isAmazonStock = False
                    End If
                ElseIf objOtherSeller.MinimumHours <= 120 Then
                    If Environment.JudgeNoStock >= 4 Then
                        isAmazonStock = False
                    End If
                ElseIf objOtherSeller.MinimumHours <= 168 Then
                    If Environment.JudgeNoStock >= 3 Then
                        isAmazonStock = False
                    End If
                ElseIf objOtherSeller.MinimumHours <= 192 Then
                    If Environment.JudgeNoStock >= 2 Then
                        isAmazonStock = False
                    End If
                ElseIf objOtherSeller.MinimumHours <= 336 Then
                    If Environment.JudgeNoStock >= 1 Then
                        isAmazonStock = False
                    End If
                Else
                    isAmazonStock = False
                End If
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Outline version of the same ladder. Missing availability or an "unknown" type counts as
    ''' absent. The fifth tier reaches 504 hours with JudgeNoStock 2, there is no tier for 1, and
    ''' anything beyond 504 hours stays in stock.
    ''' </summary>
    Private Sub Stock(ByVal objGoodsOutline As GoodsOutline)

        If objGoodsOutline.Availability Is Nothing Then
            isAmazonStock = False
            Exit Sub
        End If
        isAmazonStock = True


        If objGoodsOutline.AvailabilityType = "unknown" Then
            isAmazonStock = False
            Exit Sub
        ElseIf objGoodsOutline.MinimumHours <= 24 Then
            isAmazonStock = True
        ElseIf objGoodsOutline.MinimumHours <= 48 Then
            If Environment.JudgeNoStock >= 6 Then
                isAmazonStock = False
            End If
        ElseIf objGoodsOutline.MinimumHours <= 96 Then
            If Environment.JudgeNoStock >= 5 Then
                isAmazonStock = False
            End If

        ElseIf objGoodsOutline.MinimumHours <= 120 Then
            If Environment.JudgeNoStock >= 4 Then
                isAmazonStock = False
            End If

        ElseIf objGoodsOutline.MinimumHours <= 168 Then
            If Environment.JudgeNoStock >= 3 Then
                isAmazonStock = False
            End If

        ElseIf objGoodsOutline.MinimumHours <= 504 Then
            If Environment.JudgeNoStock >= 2 Then
                isAmazonStock = False
            End If
        End If
    End Sub
End Class
End Namespace
