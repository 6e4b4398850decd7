' Computes a new listing price from other sellers' offers for an item, subtracting this listing's
' own shipping charge and clamping the result to the item's configured bounds. The override reads
' its own shipping from the registration and sorts a copy of the seller list into the instance
' fields. It then picks a reference seller: the first with ConditionSymeren 1 when Condition is
' 11, otherwise the first seller after sorting. That seller's price plus shipping is scaled by a
' rate, and HighPrice, LowPrice and a floor of 1 are applied in turn. Any exception is logged, and
' the current price is returned unchanged.
Namespace Symeren.PriceChange

Public Class PriceChangeQuatetia
    Inherits PriceChange

    Private objGoodsExhibit As GoodsOtherSeller
    ''' <summary>
    ''' Both list fields are overwritten on every PriceChange call, so they hold only the last
    ''' call's lists, and concurrent calls on one instance would share them.
    ''' </summary>
    Private listOtherSellers As System.Collections.IList
    Private newListOtherSellers As ArrayList

    ''' <summary>
    ''' 価格(古物新品で最安値にする)
    ''' </summary>
    ''' <param name="objGoodsInfo"></param>
    ''' <param name="kekka"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function PriceChange(ByVal objGoodsInfo As GoodsInfo, ByVal kekka As String,
                                   Optional ByVal conditionAmazon As String = Nothing) As PriceComment

        Dim objPriceComment As New PriceComment()                       '価格コメントオブジェクト
        Dim objGoodsOtherSeller As GoodsOtherSeller = objGoodsInfo.GoodsOtherSeller                '他の出品者オブジェクト
        Dim objGoodsOutline As GoodsOutline = objGoodsInfo.GoodsOutline                '概要オブジェクト
        Dim objOtherSeller As New OtherSeller
        objPriceComment.Price = objGoodsInfo.GoodsRegist.CurrentPrice

        '返し用(エラー時とかの)
        Dim returnPriceComment As New PriceComment
        ' A separate object is returned from the Catch block, so a failure partway through returns
        ' the untouched current price rather than a half-adjusted one.
        returnPriceComment.Price = objGoodsInfo.GoodsRegist.CurrentPrice

        Dim shippingPrice As Integer


        Dim yobi1 = objGoodsInfo.GoodsRegist.getYobi("ShippingPrice")
        ' A missing or non-numeric ShippingPrice value counts as zero shipping.
        If IsNumeric(yobi1) Then
            shippingPrice = CInt(yobi1)
        Else
            shippingPrice = 0
        End If

        Try

            '他の出品者リスト取得
            listOtherSellers = objGoodsOtherSeller.OtherSellers
           
            '並び用の変数
            newListOtherSellers = New ArrayList(listOtherSellers)
            ' Sort uses the elements' own comparison, and the fallback branch takes whatever ends
            ' up first as the reference seller.
            newListOtherSellers.Sort()
            Dim hasOsusume = False

            '投げ銭はおすすめの出品を基準にする(おすすめの出品がカートに入っていない場合、自己出品がカートに入っている)
            If objGoodsInfo.GoodsRegist.Condition = 11 Then
                For Each objOtherSeller2 As OtherSeller In newListOtherSellers
                    ' A Nothing entry ends the search, so sellers listed after it are never
                    ' checked.
                    If objOtherSeller2 Is Nothing Then Exit For
                    'おすすめだったら
                    If objOtherSeller2.ConditionSymeren = 1 Then
                        hasOsusume = True
                        ' With a rate of 0.98, a seller price of 1000, seller shipping of 300 and
                        ' own shipping of 200, the result is Round(1300 × 0.98 − 200) = 1074.
                        objPriceComment.Price = CInt(Math.Round((objOtherSeller2.Price + objOtherSeller2.ShippingPrice) * Parameters.SelvotroSinpinRate - shippingPrice))
                        Exit For
                    End If
                Next
            End If

            If hasOsusume = False Then
                '投げ銭じゃなくて、かつおすすめの出品がカートに入っていない場合
                'おすすめの売り手が居ない場合

                '1人目
                If newListOtherSellers.Count > 0 Then
                    objOtherSeller = newListOtherSellers.Item(0)
                    objPriceComment.Price = CInt(Math.Round((objOtherSeller.Price + objOtherSeller.ShippingPrice) * Parameters.SelvotroSaiyasuneRate - shippingPrice))
                Else
                    ' This fixed starting price is used when there are no other sellers, and the
                    ' bounds below still apply to it.
                    objPriceComment.Price = 5000

                End If

            End If

            ' A bound of zero or less is ignored. Because the low bound is applied after the high
            ' one, LowPrice wins when it exceeds HighPrice.
            If objGoodsInfo.GoodsRegist.HighPrice > 0 Then
                If objPriceComment.Price > objGoodsInfo.GoodsRegist.HighPrice Then
                    objPriceComment.Price = objGoodsInfo.GoodsRegist.HighPrice
                End If
            End If
            If objGoodsInfo.GoodsRegist.LowPrice > 0 Then
                If objPriceComment.Price < objGoodsInfo.GoodsRegist.LowPrice Then
                    objPriceComment.Price = objGoodsInfo.GoodsRegist.LowPrice
                End If
            End If

            ' This floor keeps the computed price at least 1 even when subtracting shipping drove
            ' it to zero or below.
            If objPriceComment.Price < 1 Then
                objPriceComment.Price = 1
            End If

            Return objPriceComment

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString(), False)
            Return returnPriceComment
        End Try
    End Function

End Class
End Namespace
