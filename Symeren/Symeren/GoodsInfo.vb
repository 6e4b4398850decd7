' Collects catalogue and competing-offer data for batches of goods from a remote product API, in
' SP-API or MWS mode depending on SpApiOAuthFlag, and wraps each result in a GoodsInfo. Entry
' points build "ID:GoodsID" keys and pass them to getGoodsInfos or getGoodsInfosForSyuppin. Those
' call getMWSsetOtherSellers or MWSsetOtherSellersForSyuppin, which send several requests through
' GetMWSResponseBody, merge the offer lists per ID and map them back onto each key. The callers
' then fill in missing shipping, drop sellers that still have no price and re-sort. A batch holds
' at most 20 keys, and every call shares the token-error counters.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Symeren.DataBase

Namespace Symeren
Partial Public Class GoodsInfo

    Public Shared Event Message As EventHandler

    ''' <summary>
    ''' Request kinds for the MWSName argument of GetMWSResponseBody. The calls in this class pass
    ''' the bare numbers 1, 2, 3, 4 and 6, not these names. Only 7 and 8, and the unnamed 88, select
    ''' a different endpoint, and 1 is sent to the server as 11.
    ''' </summary>
    Public Const GetLowestOfferListingsForSKU As Integer = 1
    Public Const GetCompetitivePricingForSKU As Integer = 2
    Public Const GetLowestOfferListingsForASIN As Integer = 3
    Public Const GetCompetitivePricingForASIN As Integer = 4
    Public Const GetMatchingProductForIdRequest As Integer = 5
    Public Const ListMatchingProducts As Integer = 6
    Public Const GetReportCountRequest As Integer = 7
    Public Const ManageReportSchedule As Integer = 8

    ''' <summary>
    ''' The three parts of a result. Only the constructors set them, and they are read through the
    ''' read-only properties below. New(GoodsRegist) can leave objGoodsOtherSeller Nothing when its
    ''' lookups fail.
    ''' </summary>
    Private objGoodsOutline As GoodsOutline
    Private objGoodsOtherSeller As GoodsOtherSeller
    Private objGoodsRegist As GoodsRegist

    ''' <summary>
    ''' Set by the four-argument constructor and by New(GoodsRegist).
    ''' MWSgetGoodsInfosForSelvotroSyuppin matches results back to its inputs through objGoods.SKU,
    ''' and getGoodsInfos writes the requester's own offer price into it.
    ''' </summary>
    Public objGoods As Goods
    Private Shared PreAWSTime As Date

    ''' <summary>
    ''' Set True on every GoodsInfo built by the batch methods; the constructors leave it at its
    ''' default False.
    ''' </summary>
    Public isMWS As Boolean
    ''' <summary>
    ''' Filled only by getGoodsInfos, from the AmazonAsin that getMWSsetOtherSellers copied onto the
    ''' GoodsOtherSeller.
    ''' </summary>
    Public AmazonAsin As String

    ''' <summary>
    ''' Copied from GoodsOtherSeller.GetLowestOfferListingsForASINStatus, which holds the status of
    ''' whichever offer list was copied last for that ID.
    ''' </summary>
    Public status As String

    ''' <summary>
    ''' Builds a batch from goods IDs read with dbGoods.getGoodsByID. The four lists are parallel by
    ''' index. Each key is "SKU:GoodsID", the exact string that getMWSsetOtherSellers keeps as a key
    ''' of its first dictionary, so getGoodsInfos can find each result by rebuilding it. An empty
    ''' list returns Nothing. More than 20 IDs make getMWSsetOtherSellers throw; getGoodsInfos
    ''' catches and logs this and returns an empty list.
    ''' </summary>
    Public Shared Function MWSgetGoodsInfosForSaitekika(Twenty As List(Of Integer)) As List(Of GoodsInfo)

        Dim Regists As New List(Of GoodsRegist)
        Dim OutLines As New List(Of GoodsOutline)
        Dim SKUs As New List(Of String)
        Dim Goodses As New List(Of Goods)

        For Each GoodsID As Integer In Twenty
            Dim objGoods As Goods = dbGoods.getGoodsByID(GoodsID)
            ' Only the part before the first colon is sent as the SKU. The GoodsID suffix keeps
            ' two goods that share an SKU as separate keys, and both receive the same
            ' GoodsOtherSeller object.
            SKUs.Add(objGoods.SKU & ":" & objGoods.GoodsID)
            Regists.Add(New GoodsRegist(objGoods))
            OutLines.Add(New GoodsOutline)
            Goodses.Add(objGoods)
        Next

        If SKUs.Count > 0 Then
            Return getGoodsInfos(SKUs, Goodses, OutLines, Regists)
        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' Fetches offers for goods by product ID. For any ID whose result has no competing sellers, it
    ''' asks UtilSymeren.GetNewAsin for a replacement ID and fetches again under that ID. Keys are
    ''' "PRODUCTID:GoodsID" with the ID upper-cased. Results are not returned: they are assigned
    ''' back onto the matching entries of Twenty.
    ''' </summary>
    Public Shared Sub MWSgetGoodsInfosForSelvotroSyuppin(Twenty As List(Of SyuppinGoodsInfo))
        Dim ResultList As List(Of GoodsInfo)

        Dim Regists As New List(Of GoodsRegist)
        Dim OutLines As New List(Of GoodsOutline)
        Dim SKUs As New List(Of String)
        Dim ASINOtherSellerDic As New Dictionary(Of String, GoodsOtherSeller)
        Dim Goodses As New List(Of Goods)
        Dim AsinPair As New Dictionary(Of String, String)
        Dim anotherRegists As New List(Of GoodsRegist)
        Dim anotherOutLines As New List(Of GoodsOutline)
        Dim anotherGoodses As New List(Of Goods)
        Dim anotherASINOtherSellerDic As New Dictionary(Of String, GoodsOtherSeller)
        Dim BAsinChanged As Boolean = False

        For Each SG As SyuppinGoodsInfo In Twenty
            SKUs.Add(SG.GD.ProductId.ToUpper & ":" & SG.GD.GoodsID)
            Regists.Add(New GoodsRegist(SG.GD))
            OutLines.Add(New GoodsOutline)
            Goodses.Add(SG.GD)
        Next

        ' Turns the key list into a dictionary whose values are all Nothing. The same product ID
        ' with the same GoodsID twice collapses to one entry, while the parallel lists still hold
        ' both goods.
        For Each value As String In SKUs
            If Not ASINOtherSellerDic.ContainsKey(value.ToUpper) Then
                ASINOtherSellerDic.Add(value.ToUpper, Nothing)
            End If
        Next

        ' These are reference assignments, not copies. The re-keying below edits
        ' ASINOtherSellerDic itself, and the second fetch reuses the same OutLines and Regists
        ' lists, overwriting their slots.
        anotherRegists = Regists
        anotherOutLines = OutLines
        anotherGoodses = Goodses
        anotherASINOtherSellerDic = ASINOtherSellerDic

        If ASINOtherSellerDic.Count > 0 Then
            ' The first fetch fills the dictionary values in place, and keys whose ID returned
            ' nothing keep Nothing. Passing True skips the single-ID TrnDayOffers path in
            ' MWSsetOtherSellersForSyuppin, so offers are always requested.
            ResultList = getGoodsInfosForSyuppin(ASINOtherSellerDic, Goodses, OutLines, Regists, Nothing, True)
            For Each item As KeyValuePair(Of String, GoodsOtherSeller) In ASINOtherSellerDic
                ' Only IDs that returned a result with an empty seller list are candidates for a
                ' replacement. IDs with no result at all are left alone.
                If item.Value IsNot Nothing AndAlso item.Value.OtherSellers.Count = 0 Then
                    Dim ASIN As String = item.Key.Split(":")(0)
                    Dim newASIN As String = UtilSymeren.GetNewAsin(item.Key.Split(":")(0))
                    If newASIN IsNot Nothing Then
                        If newASIN IsNot "" And newASIN <> item.Key.Split(":")(0) Then
                            AsinPair.Add(item.Key, newASIN.ToUpper)
                            BAsinChanged = True
                        End If
                    Else
                        ' A Nothing reply from GetNewAsin shows a modal message box, once for each
                        ' affected key, and the key stays unchanged.
                        MsgBox("Amazonからの情報取得時にエラーが発生しました、" & vbNewLine &
                           "サポート窓口へお問い合わせをお願いします。", MsgBoxStyle.OkOnly, "エラー")
                    End If
                End If
            Next

            ' Each re-made key puts the new ID in front of the old key, so "B000X:15" with
            ' replacement "B000Y" becomes "B000Y:B000X:15". MWSsetOtherSellersForSyuppin requests
            ' and matches by the part before the first colon, here B000Y. getGoodsInfosForSyuppin
            ' rebuilds the same three-part key through AsinPair.
            If BAsinChanged Then
                For Each item As KeyValuePair(Of String, String) In AsinPair
                    anotherASINOtherSellerDic.Remove(item.Key)
                    anotherASINOtherSellerDic.Add(item.Value.ToUpper & ":" & item.Key, Nothing)
                Next
                ResultList.Clear()
                ' All IDs are requested again. Keys that were not re-made already hold their
                ' first-pass values, and MWSsetOtherSellersForSyuppin only fills keys whose value
                ' is Nothing. So those keys keep their first results, and only the re-made keys
                ' receive new data.
                ResultList = getGoodsInfosForSyuppin(anotherASINOtherSellerDic, anotherGoodses, anotherOutLines, anotherRegists, AsinPair, True)
            End If
        End If

        ' Results are matched by objGoods.SKU against SG.SKU. The first entry of Twenty with that
        ' SKU is assigned the result, so a later entry with the same SKU is never filled from this
        ' loop.
        For Each resultInfo As GoodsInfo In ResultList
            For Each SG As SyuppinGoodsInfo In Twenty
                If resultInfo.objGoods.SKU = SG.SKU Then
                    SG.GI = resultInfo
                    Exit For
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Turns one batch into GoodsInfo objects. getMWSsetOtherSellers returns two dictionaries: key
    ''' string to GoodsOtherSeller (Nothing when there is no data), and SKU to the requester's own
    ''' offer. Each goods' key is rebuilt as "SKU:GoodsID" to pick its result, so the four lists
    ''' must be parallel. Three passes follow: a common shipping price, confirming or dropping
    ''' unpriced sellers, and recording the requester's own price. Any exception goes to
    ''' ErrorHandler, and the list built so far is returned.
    ''' </summary>
    Private Shared Function getGoodsInfos(SKUGoodsIDList As List(Of String), Goodses As List(Of Goods), OutLines As List(Of GoodsOutline), Regists As List(Of GoodsRegist)) As List(Of GoodsInfo)
        ' Stays True throughout. In the shipping pass the Or therefore just records whether any
        ' seller lacked a confirmed price, and that decides whether the item is re-sorted.
        Dim BisGetError As Boolean = True

        Dim ResultList As New List(Of GoodsInfo)

        Try
            Dim objGOSList_w() = getMWSsetOtherSellers(SKUGoodsIDList)

            Dim skuOsellers As Dictionary(Of String, GoodsOtherSeller) = objGOSList_w(0)
            Dim sku_OtherSellerList As Dictionary(Of String, OtherSeller) = objGOSList_w(1)

            ' Goods whose key is absent, or whose result is Nothing, get no GoodsInfo. The
            ' returned list can therefore be shorter than the input and is not index-aligned with
            ' it.
            For i As Integer = 0 To Goodses.Count - 1
                Dim sku As String = Goodses(i).SKU
                If skuOsellers.ContainsKey(sku & ":" & Goodses(i).GoodsID) Then
                    Dim gos As GoodsOtherSeller = skuOsellers(sku & ":" & Goodses(i).GoodsID)
                    If gos IsNot Nothing Then

                        ' Replacing OutLines(i) also changes the caller's list, since the list
                        ' object is shared. The registration's price bounds and quantity are
                        ' refreshed from the goods.
                        OutLines(i) = gos.OutLine
                        Regists(i).HighPrice = Goodses(i).HighPrice
                        Regists(i).LowPrice = Goodses(i).LowPrice
                        Regists(i).Quantity = Goodses(i).Quantity
                        ' Goods conditions 1 to 4 are paired with the used cart, and condition 11
                        ' with the new cart. When the requester holds the cart for the goods' own
                        ' condition, the whole GoodsOtherSeller is flagged as belonging to the
                        ' requester.
                        If gos.CartUsed IsNot Nothing AndAlso gos.CartUsed.isbelongsToRequester AndAlso (Goodses(i).Condition >= 1 AndAlso Goodses(i).Condition <= 4) Then
                            gos.isbelongsToRequester = True
                        Else
                            If gos.CartNew IsNot Nothing AndAlso gos.CartNew.isbelongsToRequester AndAlso Goodses(i).Condition = 11 Then
                                gos.isbelongsToRequester = True
                            End If
                        End If

                        Dim GO As New GoodsInfo(OutLines(i), gos, Regists(i), Goodses(i))

                        GO.status = gos.GetLowestOfferListingsForASINStatus
                        GO.AmazonAsin = gos.AmazonAsin
                        GO.isMWS = True

                        ResultList.Add(GO)
                    End If
                End If
            Next

            ' Checks whether all sellers other than FBA and Amazon ask the same shipping. Example:
            ' 350, FBA, 350, 350 stores ShippingPrice 350 and count 3. A run of 350 then 400 stops
            ' at the mismatch and stores nothing. With no such sellers, price 0 and count 0 are
            ' stored.
            For Each goodsInfoItem In ResultList
                Dim price As Double = 0
                Dim Countshipping As Integer = 0
                Dim AllShippingIsSame As Boolean = True
                For i As Integer = 0 To goodsInfoItem.GoodsOtherSeller.OtherSellers.Count - 1
                    Dim OS As OtherSeller = goodsInfoItem.GoodsOtherSeller.OtherSellers(i)
                    If OS.IsFBA Or OS.isAmazon Then
                        Continue For
                    End If
                    If Countshipping = 0 Then
                        price = OS.ShippingPrice
                    Else
                        If price <> OS.ShippingPrice Then
                            AllShippingIsSame = False
                            Exit For
                        End If
                    End If
                    Countshipping += 1
                Next
                If AllShippingIsSame Then
                    goodsInfoItem.GoodsOtherSeller.ShippingPrice = price
                    goodsInfoItem.GoodsOtherSeller.count = Countshipping
                End If
            Next

            Dim deleteOtherSellers As New List(Of OtherSeller)

            ' Gives sellers without a confirmed price one here. Amazon and FBA sellers keep their
            ' own shipping. For the others, each source is tried only while Shipping is still 0 or
            ' below, so the first positive value wins. The order is: SouryouBook for product IDs
            ' starting with "4", then the goods' Category extra value, then its numeric
            ' ShippingPrice extra value, then the offer result's category.
            For Each goodsInfoItem In ResultList
                Dim isExistsNonPriceOKs As Boolean = False
                For Each OS In goodsInfoItem.GoodsOtherSeller.OtherSellers
                    If OS.isPriceOK = False Then
                        isExistsNonPriceOKs = isExistsNonPriceOKs Or BisGetError
                        Dim Shipping As Integer = 0
                        If OS.isAmazon Or OS.IsFBA Then
                            Shipping = 0
                            OS.Totalprice = OS.Price + OS.ShippingPrice
                            OS.isPriceOK = True
                        Else
                            If (goodsInfoItem.objGoods.ProductId IsNot Nothing AndAlso goodsInfoItem.objGoods.ProductId.Trim.StartsWith("4")) Then
                                Shipping = SouryouBook
                            End If
                            If Shipping <= 0 AndAlso goodsInfoItem.objGoods.getYobi("Category") IsNot Nothing Then
                                Shipping = getShippingPriceByCategory(goodsInfoItem.objGoods.getYobi("Category"), False)
                            End If
                            If Shipping <= 0 AndAlso goodsInfoItem.objGoods.getYobi("ShippingPrice") IsNot Nothing AndAlso IsNumeric(goodsInfoItem.objGoods.getYobi("ShippingPrice")) Then
                                Shipping = CType(goodsInfoItem.objGoods.getYobi("ShippingPrice"), Integer)
                            End If
                            If Shipping <= 0 AndAlso goodsInfoItem.GoodsOtherSeller.ProductCategoryId1 IsNot Nothing Then
                                Shipping = getShippingPriceByCategory(goodsInfoItem.GoodsOtherSeller.ProductCategoryId1, True)
                            End If
                            ' A seller that still has no positive shipping gets SouryouOther in
                            ' its total but stays unconfirmed. It is removed after the loop,
                            ' because removing it inside the For Each would throw while the list
                            ' is being enumerated.
                            If Shipping > 0 Then
                                OS.ShippingPrice = Shipping
                                OS.Totalprice = OS.Price + OS.ShippingPrice
                                OS.isPriceOK = True
                            Else
                                OS.ShippingPrice = SouryouOther
                                OS.Totalprice = OS.Price + OS.ShippingPrice
                                OS.isPriceOK = False
                                deleteOtherSellers.Add(OS)
                            End If
                        End If
                    End If
                Next
                If deleteOtherSellers.Count > 0 Then
                    For Each delSeller As OtherSeller In deleteOtherSellers
                        goodsInfoItem.GoodsOtherSeller.OtherSellers.Remove(delSeller)
                    Next
                End If

                ' The removal list is shared by every item, so it must be emptied before the next
                ' one.
                deleteOtherSellers.Clear()

                ' Totals changed, so the sellers are re-sorted by CreateSortPrice. Array.Sort with
                ' a key array moves the seller array in step with the keys. It is not a stable
                ' sort, so sellers with equal keys may swap. Items whose sellers were all
                ' confirmed keep their order.
                If isExistsNonPriceOKs Then
                    Dim PriceSort As Integer() = New Integer(goodsInfoItem.GoodsOtherSeller.OtherSellers.Count - 1) {}
                    Dim otherSellerSort As OtherSeller() = New OtherSeller(goodsInfoItem.GoodsOtherSeller.OtherSellers.Count - 1) {}

                    For i As Integer = 0 To goodsInfoItem.GoodsOtherSeller.OtherSellers.Count - 1
                        PriceSort(i) = MwsResultClient.CreateSortPrice(goodsInfoItem.GoodsOtherSeller.OtherSellers(i))
                        otherSellerSort(i) = goodsInfoItem.GoodsOtherSeller.OtherSellers(i)
                    Next

                    Array.Sort(Of Integer, OtherSeller)(PriceSort, otherSellerSort)

                    Dim otherSellerList As New List(Of OtherSeller)

                    For Each sortSeller As OtherSeller In otherSellerSort
                        otherSellerList.Add(sortSeller)
                    Next

                    goodsInfoItem.GoodsOtherSeller.OtherSellers = otherSellerList
                End If
            Next

            Dim feedbackHyouzi As New Dictionary(Of Integer, Integer)

            For Each item As KeyValuePair(Of String, OtherSeller) In sku_OtherSellerList
                Dim tmpCount As Integer
                If feedbackHyouzi.TryGetValue(item.Value.Feedback, tmpCount) Then
                    feedbackHyouzi(item.Value.Feedback) = tmpCount + 1
                Else
                    feedbackHyouzi.Add(item.Value.Feedback, 1)
                End If
            Next

            Dim maxkey As Integer = 0
            Dim maxValue As Integer = 0

            For Each item As KeyValuePair(Of Integer, Integer) In feedbackHyouzi
                If maxkey = 0 Then
                    maxkey = item.Key
                    maxValue = item.Value
                Else
                    If maxValue < item.Value Then
                        maxkey = item.Key
                        maxValue = item.Value
                    End If
                End If
            Next

            ' Writes the requester's price and shipping onto the goods only when the own offer
            ' recorded for that SKU matches the goods' condition and FBA mode, carries SellerID
            ' and has a confirmed price. Otherwise the goods' fields stay as they were.
            For Each resultInfo In ResultList
                Dim goodsSku As String = resultInfo.objGoods.SKU
                Dim m_OtherSeller As OtherSeller = Nothing
                If sku_OtherSellerList.TryGetValue(goodsSku, m_OtherSeller) Then
                    If resultInfo.objGoods.Condition = m_OtherSeller.ConditionAmazon Then
                        If resultInfo.objGoods.isFBA = m_OtherSeller.IsFBA Then
                            If m_OtherSeller.sellID = SellerID Then
                                If (m_OtherSeller.isPriceOK = True) Then
                                    resultInfo.objGoods.isMyAmazonDataGet = True
                                    resultInfo.objGoods.myAmazonPrice = m_OtherSeller.Price
                                    resultInfo.objGoods.myAmazonShippingPrice = m_OtherSeller.ShippingPrice
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' The goods' product IDs are attached to the error report. The partial list is still
            ' returned, so a failure midway yields fewer results rather than an exception.
            ErrorHandler.ProcessError(ex, String.Empty, "ErrorAsins=" & String.Join(",", Goodses.Select(Function(x) x.ProductId)))
        End Try

        Return ResultList

    End Function

    ''' <summary>
    ''' Sends one form-encoded POST to the endpoint under UtilAzure.AZURE_DOMAIN and returns the
    ''' body text; MWSName and SpApiOAuthFlag choose the endpoint. Failures are retried up to ten
    ''' times, and quota and LWA replies wait 1.9 seconds first. All calls share a tally of LWA
    ''' token failures. Once it sets isTokenError, every call returns an empty string without
    ''' sending. Some bodies are percent-decoded before they are returned.
    ''' </summary>
    Public Shared Function GetMWSResponseBody(MWSName As Integer, ItemCondition As String, ExcludeMe As Boolean, content As String, IdType As String) As String

        Dim enc As Encoding = Encoding.UTF8

        Dim url As String = ""

        ' Request 1 is always sent as 11. The remap comes before any other check, so both the
        ' endpoint choice and the posted MWSName see 11.
        If MWSName = 1 Then
            MWSName = 11
        End If
        ' 7 goes to the report-count endpoint, and 8 to a report-management endpoint that depends
        ' on the mode. 88 goes to the upload-status endpoint, and every other number to the
        ' product endpoint of the current mode.
        If MWSName = 7 Then
            url = UtilAzure.AZURE_DOMAIN & "api/MWSReportCount/"
        ElseIf MWSName = 8 Then
            If UtilSymeren.SpApiOAuthFlag Then
                url = UtilAzure.AZURE_DOMAIN & "api/SpApiManageReport/"
            Else
                url = UtilAzure.AZURE_DOMAIN & "api/MWSManageReport/"
            End If
        ElseIf MWSName = 88 Then
            url = UtilAzure.AZURE_DOMAIN & "api/GetUploadStatuses/"
        Else
            If UtilSymeren.SpApiOAuthFlag Then
                url = UtilAzure.AZURE_DOMAIN & "api/SpApiProduct/"
            Else
                url = UtilAzure.AZURE_DOMAIN & "api/MWSProduct/"
            End If
        End If

        Dim responseBody As String = ""

        Dim retryCount As Integer = 0
        Dim retryLimit As Integer = 10

        Dim reqStream As Stream = Nothing
        Dim resReader As StreamReader = Nothing
        Dim resStream As Stream = Nothing
        Dim statusCd As Integer

        ' Each pass rebuilds and sends a fresh request. The loop ends in one of five ways:
        ' success, a signature-mismatch reply, a not-found 500 (returning an empty string), the
        ' token tally tripping, or a throw once retryCount reaches retryLimit.
        Do
            'せど楽ツールからは処理を中断する
            If isTokenError Then
                Exit Do
            End If
            Dim postContent As String = ""
            Dim paramList As New Hashtable

            ' The identity sent depends on IdType. "MWSTokenCheck" sends content as the token with
            ' the shared SellerID. "StartMWSCheck" sends content as the token and ItemCondition as
            ' the seller ID. Any other IdType uses the shared MWSAuthToken and SellerID. content
            ' is also posted as "content" in every case.
            If IdType = "MWSTokenCheck" Then
                paramList("MWSAuthToken") = content
                paramList("SellerId") = SellerID
            ElseIf IdType = "StartMWSCheck" Then
                paramList("MWSAuthToken") = content
                paramList("SellerId") = ItemCondition
            Else
                paramList("MWSAuthToken") = MWSAuthToken
                paramList("SellerId") = SellerID
            End If
            paramList("MWSName") = MWSName
            paramList("applicationVersion") = My.Application.Info.Version.ToString()
            paramList("ItemCondition") = ItemCondition
            paramList("ExcludeMe") = ExcludeMe.ToString()
            paramList("content") = content
            paramList("IdType") = IdType

            If SpApiOAuthFlag Then
                paramList("SpApiRefreshToken") = SpApiRefreshToken
            End If

            If MWSName = 88 Then
                paramList("AppVer") = My.Application.Info.Version.ToString()
            End If

            ' Each name and value is escaped with Uri.EscapeDataString and joined with "&", and
            ' the trailing "&" is trimmed. A Hashtable gives no fixed key order, which form
            ' encoding does not need. ExcludeMe is posted as "True" or "False".
            For Each p As String In paramList.Keys
                postContent &= $"{Uri.EscapeDataString(p)}={Uri.EscapeDataString(Convert.ToString(paramList(p)))}&"
            Next
            postContent = postContent.TrimEnd("&"c)

            Dim postBytes As Byte() = Encoding.UTF8.GetBytes(postContent)

            Dim apiRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)

            apiRequest.Method = "POST"
            apiRequest.ContentType = "application/x-www-form-urlencoded"
            ' The escaped body is pure ASCII, so its UTF-8 byte count, which ContentLength must
            ' match exactly, equals its character count.
            apiRequest.ContentLength = postBytes.Length

            If SpApiOAuthFlag Then
                ' Setting Proxy to Nothing sends the SP-API request directly, without the system
                ' proxy.
                apiRequest.Proxy = Nothing
                apiRequest.Accept = "gzip, deflate, br"
            End If

            Dim ResultClientList As New Dictionary(Of String, OtherSeller)

            Try
                If Not SpApiOAuthFlag Then
                    UtilSymeren.WaitProductMWS(1)
                End If
                reqStream = apiRequest.GetRequestStream()
                reqStream.Write(postBytes, 0, postBytes.Length)
                reqStream.Close()

                ' GetResponse throws a WebException for error statuses such as 500, so those go
                ' straight to the Catch. The status check below only sees codes that did not
                ' throw.
                Dim apiResponse As WebResponse = apiRequest.GetResponse()

                resStream = apiResponse.GetResponseStream()
                resReader = New StreamReader(resStream, enc)
                responseBody = resReader.ReadToEnd()

                resReader.Close()
                resStream.Close()

                statusCd = DirectCast(apiResponse, HttpWebResponse).StatusCode

                ' A throttled reply is thrown so that the Catch counts a retry. In MWS mode the
                ' Catch also calls Throttled(1), so such a reply passes through Throttled twice.
                If responseBody.Contains("Request is throttled") Then
                    UtilSymeren.Throttled(1)
                    Throw New ApplicationException(responseBody)
                End If
                ' A signature mismatch is not retried. The loop ends, and the mismatch body is
                ' returned to the caller as the result.
                If responseBody.Contains("The request signature we calculated does not match the signature you provided") Then
                    Exit Do
                End If

                ' Quota and LWA replies wait 1.9 seconds and count as retries. Ten in a row end in
                ' the exception below, after about 19 seconds of waiting.
                If responseBody.Contains("exceeded your quota") Then
                    retryCount += 1
                    Thread.Sleep(1900)
                Else
                    If responseBody.Contains("Error getting LWA") Then
                        retryCount += 1
                        Thread.Sleep(1900)
                    Else
                        ' A reply carrying the service's own error marker text, or any status
                        ' other than 200, is thrown into the Catch and retried. Any other reply
                        ' ends the loop as a success.
                        If (responseBody.Contains("せど楽エラー")) Then
                            Throw New ApplicationException(responseBody)
                        Else
                            If (statusCd <> 200) Then
                                Throw New ApplicationException(responseBody)
                            End If
                            Exit Do
                        End If
                    End If
                End If

            Catch ex As Exception
                ' The 500 test matches the localized WebException message text, so it only applies
                ' when the runtime reports the Japanese wording. The error body is read, and a
                ' not-found body ends the loop with an empty result and no retry.
                If ex.Message.Contains("リモート サーバーがエラーを返しました: (500) 内部サーバー エラーです") Then
                    resStream = CType(ex, WebException).Response.GetResponseStream()
                    resReader = New StreamReader(resStream, enc)
                    responseBody = resReader.ReadToEnd()
                    CType(ex, WebException).Response.Close()
                    If responseBody.Contains("Resource that you are looking for is not found") Then
                        responseBody = ""
                        Exit Do
                    End If
                End If
                ' In SP-API mode the shared tally counts LWA token failures and stamps the time of
                ' the first one; the listed non-OK reply resets the tally. The error is then
                ' logged and the loop pauses for 2 seconds. MWS mode calls Throttled(1) instead.
                If UtilSymeren.SpApiOAuthFlag Then
                    If responseBody.Contains("SP-API: Error getting LWA Access Token") Then
                        TokenErrorCount += 1
                        If TokenErrorCount = 1 Then
                            TokenErrorStartTime = Now
                        End If
                    ElseIf responseBody.Contains("Amazon Api didn't respond with Okay, see exception for more details") Then
                        TokenErrorCount = 0
                    End If
                    UtilSymeren.ErrorLog("定義されていない例外が発生しました。 statusCd: " & statusCd & ", responseBody: " & responseBody & ":" & TokenErrorCount, True)
                    Thread.Sleep(2000)
                Else
                    UtilSymeren.Throttled(1)
                End If
                ' From here on responseBody holds the exception message, so the exception thrown
                ' at the retry limit carries the last error message rather than a server body. The
                ' streams and the error response are closed before the next attempt.
                retryCount += 1
                responseBody = ex.Message
                If reqStream IsNot Nothing Then
                    reqStream.Close()
                End If
                If resReader IsNot Nothing Then
                    resReader.Close()
                End If
                If resStream IsNot Nothing Then
                    resStream.Close()
                End If
                If TypeOf ex Is WebException AndAlso CType(ex, WebException).Response IsNot Nothing Then
                    CType(ex, WebException).Response.Close()
                End If
            End Try

            ' With retryLimit 10, the tenth failure throws and reports the count and the last
            ' message. A success on any earlier attempt returns normally.
            If retryCount >= retryLimit Then
                Throw New ApplicationException(String.Format("GetMWSResponseBodyで{0}回エラー ({1})", retryCount, responseBody))
            End If

            ' The tally is shared across calls, so it can pass 100 even though each call retries
            ' at most ten times. Example: 101 LWA failures within three minutes of the first set
            ' isTokenError and stop. If the first failure is older than three minutes, the tally
            ' just resets to 0, and the next failure starts a new window.
            If TokenErrorCount > 100 Then
                If TokenErrorStartTime.AddMinutes(3) > Now Then
                    UtilSymeren.ErrorLog("トークンエラーにより最適化を中断します。" & " TokenError: " & TokenErrorCount, True)
                    isTokenError = True
                    TokenErrorCount = 0
                    Exit Do
                Else
                    TokenErrorCount = 0
                End If
            End If
        Loop

        ' If the body holds any of the listed percent-escapes, the whole body is unescaped once
        ' with Uri.UnescapeDataString. Other bodies are returned untouched, so any other escapes
        ' in them stay encoded.
        If (responseBody.Contains("%28") OrElse responseBody.Contains("%29") OrElse responseBody.Contains("%23") OrElse responseBody.Contains("%26")) OrElse responseBody.Contains("%2B") OrElse
           (responseBody.Contains("%5B") OrElse responseBody.Contains("%5D")) OrElse (responseBody.Contains("%3C") OrElse responseBody.Contains("%3E")) OrElse
           (responseBody.Contains("%20") OrElse responseBody.Contains("%EF%BC%8D") OrElse responseBody.Contains("%E2%80%90") OrElse responseBody.Contains("%2F")) Then

            responseBody = Uri.UnescapeDataString(responseBody)
        End If


        Return responseBody

    End Function

    ''' <summary>
    ''' Fetches competing offers for up to 20 "SKU:GoodsID" keys and returns an Object array.
    ''' Element 0 maps every input key to its GoodsOtherSeller or Nothing; element 1 maps an SKU to
    ''' the requester's own offer. SP-API mode runs five requests in parallel tasks, and MWS mode
    ''' runs four in sequence. Both modes merge listings per SKU, keep one Amazon entry, sort by
    ''' CreateSortPrice and copy cart and count data from the competitive-pricing reply.
    ''' </summary>
    Public Shared Function getMWSsetOtherSellers(SKUGoodsIDList As List(Of String)) As Object()

        ' Exactly 20 keys are accepted. The check counts keys, not distinct SKUs.
        If SKUGoodsIDList.Count > 20 Then
            Throw New ApplicationException("２０個以上SKUが存在します。")
        End If

        Dim SKUList As New List(Of String)

        ' SKU parts are joined with commas in input order, duplicates included. The merges below
        ' guard their dictionary inserts, so a repeated SKU still yields one entry.
        Dim asinList As String = ""
        For Each v As String In SKUGoodsIDList
            SKUList.Add(v.Split(":")(0))
            asinList &= v.Split(":")(0) & ","
        Next
        asinList = asinList.TrimEnd(","c)

        Dim skuOsellers As Dictionary(Of String, GoodsOtherSeller) = New Dictionary(Of String, GoodsOtherSeller)
        Dim skuOtherSellerList As Dictionary(Of String, OtherSeller) = New Dictionary(Of String, OtherSeller)

        If SpApiOAuthFlag Then
            Dim Task_w As Task
            Dim responseBodyUsed_w As String
            Dim resMewResultUsed_w As GetLowestOfferListingsForSKUResponse
            Dim responseBodyNew_w As String
            Dim resMewResultNew_w As GetLowestOfferListingsForSKUResponse
            Dim responseBodyCollectible_w As String
            Dim resMewResultCollectible_w As GetLowestOfferListingsForSKUResponse
            Dim resMewResultCollect_w As GetLowestOfferListingsForSKUResponse
            Dim resMewResultCart_w As GetCompetitivePricingForSKUResponse
            Dim myOsellerOfferList As New List(Of Dictionary(Of String, GetLowestOfferListingsForSKUResult))

            ' Five requests run in parallel: lowest offers for Used, New and Collectible, a second
            ' New request kept separately, and competitive pricing. Each task writes its own local
            ' variable. Each result is read only after its task has been waited on.
            Task_w = Task.Run(Sub()
                                  responseBodyUsed_w = GetMWSResponseBody(1, "Used", True, asinList, "")
                                  resMewResultUsed_w = New GetLowestOfferListingsForSKUResponse(responseBodyUsed_w)
                              End Sub
            )
            Dim Task_w2 = Task.Run(Sub()
                                       responseBodyNew_w = GetMWSResponseBody(1, "New", True, asinList, "")
                                       resMewResultNew_w = New GetLowestOfferListingsForSKUResponse(responseBodyNew_w)
                                   End Sub
            )
            Dim Task_w3 = Task.Run(Sub()
                                       responseBodyCollectible_w = GetMWSResponseBody(1, "Collectible", True, asinList, "")
                                       resMewResultCollectible_w = New GetLowestOfferListingsForSKUResponse(responseBodyCollectible_w)
                                   End Sub
            )
            Dim taskList As New List(Of Task)(New Task() {Task_w, Task_w2, Task_w3})

            Dim Task_ascfasf = Task.Run(Sub()
                                            Dim responseBodyCollect_w = GetMWSResponseBody(1, "New", True, asinList, "")
                                            resMewResultCollect_w = New GetLowestOfferListingsForSKUResponse(responseBodyCollect_w)
                                        End Sub
            )
            Dim Task_ascfasf2 = Task.Run(Sub()
                                             Dim responseBodyCart_w = GetMWSResponseBody(2, "", True, asinList, "")
                                             resMewResultCart_w = New GetCompetitivePricingForSKUResponse(responseBodyCart_w)
                                         End Sub
            )

            ' WaitAll waits only for the three list requests. A failure in any of them is thrown
            ' from here as an AggregateException.
            Task.WaitAll(taskList.ToArray)

            ' The order Used, New, Collectible matters. It decides which list supplies the merged
            ' sellers and whose status is copied last.
            myOsellerOfferList.Add(resMewResultUsed_w.ResultDic)
            myOsellerOfferList.Add(resMewResultNew_w.ResultDic)
            myOsellerOfferList.Add(resMewResultCollectible_w.ResultDic)

            ' For every SKU, the first own offer found across the three lists, in that order, is
            ' recorded as the requester's offer. Rows carrying SellerID are then removed from both
            ' listing collections. The removal runs only when MyOfferList is not empty, and it
            ' walks backwards so that RemoveAt does not skip the next row.
            For i As Integer = 0 To myOsellerOfferList.Count - 1
                For Each myOseller As KeyValuePair(Of String, GetLowestOfferListingsForSKUResult) In myOsellerOfferList(i)
                    Dim asin As String = myOseller.Key
                    For Each myOsellerOffer As LowestOfferListing In myOseller.Value.MyOfferList
                        If Not skuOtherSellerList.ContainsKey(asin) Then
                            skuOtherSellerList.Add(asin, myOsellerOffer.OSeller)
                        End If
                        For index As Integer = myOseller.Value.LowestOfferListings.Count - 1 To 0 Step -1
                            If SellerID = myOseller.Value.LowestOfferListings(index).sellID Then
                                myOseller.Value.LowestOfferListings.RemoveAt(index)
                            End If
                        Next
                        For index As Integer = myOseller.Value.OtherSellerList.Count - 1 To 0 Step -1
                            If SellerID = myOseller.Value.OtherSellerList(index).sellID Then
                                myOseller.Value.OtherSellerList.RemoveAt(index)
                            End If
                        Next
                    Next
                    ' Sellers with ConditionAmazon 11 are stripped from all three lists, the New
                    ' list included. This loop does not touch the separately fetched New result,
                    ' which keeps those sellers and is what adds them back later.
                    For index As Integer = myOseller.Value.OtherSellerList.Count - 1 To 0 Step -1
                        Dim OS As OtherSeller = myOseller.Value.OtherSellerList(index)
                        If OS.ConditionAmazon = 11 Then
                            myOseller.Value.OtherSellerList.Remove(OS)
                        End If
                    Next
                Next
            Next

            Dim myOtherSellerList As New List(Of Dictionary(Of String, GetLowestOfferListingsForSKUResult))

            ' The separate New result only has the requester's rows removed. It keeps its
            ' condition-11 sellers and records no own offer.
            Task_ascfasf.Wait()

            myOtherSellerList.Add(resMewResultCollect_w.ResultDic)

            For i As Integer = 0 To myOtherSellerList.Count - 1
                For Each myOseller As KeyValuePair(Of String, GetLowestOfferListingsForSKUResult) In myOtherSellerList(i)
                    For Each myOsellerOffer As LowestOfferListing In myOseller.Value.MyOfferList
                        For index As Integer = myOseller.Value.LowestOfferListings.Count - 1 To 0 Step -1
                            If SellerID = myOseller.Value.LowestOfferListings(index).sellID Then
                                myOseller.Value.LowestOfferListings.RemoveAt(index)
                            End If
                        Next
                        For index As Integer = myOseller.Value.OtherSellerList.Count - 1 To 0 Step -1
                            If SellerID = myOseller.Value.OtherSellerList(index).sellID Then
                                myOseller.Value.OtherSellerList.RemoveAt(index)
                            End If
                        Next
                    Next
                Next
            Next

            Task_ascfasf2.Wait()

            ' Marks a new cart as Amazon's when a seller in the separate New list has the same
            ' total and is Amazon. Example: a cart totalling 1980 plus an Amazon seller at 1980
            ' sets the flag. Errors for one SKU, such as a missing key, are swallowed so the other
            ' SKUs continue.
            For Each sku As KeyValuePair(Of String, GetCompetitivePricingForSKUResult) In resMewResultCart_w.ResultDic
                Try
                    If sku.Value.CartNew IsNot Nothing AndAlso resMewResultCollect_w IsNot Nothing AndAlso resMewResultCollect_w.ResultDic(sku.Key) IsNot Nothing Then
                        For Each msku As OtherSeller In resMewResultCollect_w.ResultDic(sku.Key).OtherSellerList
                            If sku.Value.CartNew.Totalprice = msku.Totalprice Then
                                If msku.isAmazon Then
                                    sku.Value.CartNew.isAmazon = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            Next

            ' These working collections live across SKUs. addNewSellers and isPriceOKOtherSellers
            ' are cleared once per SKU, not once per list index.
            Dim responceSeller As New Dictionary(Of String, List(Of OtherSeller))
            Dim isPriceOKOtherSellers As New List(Of OtherSeller)
            Dim addNewSellers As New List(Of OtherSeller)
            Dim AmazonOnliedSellers As New Dictionary(Of String, Boolean)

            For Each sku As String In SKUList

                addNewSellers.Clear()
                isPriceOKOtherSellers.Clear()

                ' Queues the Collectible sellers for the SKU first; a missing SKU just skips this
                ' step. The same queue is appended to each list below, so queued sellers build up
                ' across indexes.
                Try
                    If resMewResultCollectible_w.ResultDic(sku) IsNot Nothing Then
                        If resMewResultCollectible_w.ResultDic(sku).OtherSellerList.Count Then
                            For Each OS As OtherSeller In resMewResultCollectible_w.ResultDic(sku).OtherSellerList
                                addNewSellers.Add(OS)
                            Next
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' Checks whether list index (Used, New, Collectible) holds the SKU. A missing key
                ' throws from the dictionary indexer and leaves the flag False.
                For index As Integer = 0 To myOsellerOfferList.Count - 1
                    Dim isExistsItemsUsed As Boolean = False
                    Try
                        Dim checkDic As Dictionary(Of String, GetLowestOfferListingsForSKUResult) = myOsellerOfferList(index)
                        Dim checkitem As GetLowestOfferListingsForSKUResult = myOsellerOfferList(index)(sku)
                        isExistsItemsUsed = True
                    Catch ex As Exception
                    End Try
                    If isExistsItemsUsed Then
                        Dim isClientErrorItemsUsed As Boolean = False
                        Dim isClientErrorItemsCollect As Boolean = False
                        Dim isClientErrorItemsNew As Boolean = False

                        ' isGetError for the SKU is True only when three sources all report
                        ' "ClientError": the list checked here, the separate New list and the
                        ' pricing reply. It is stored from the first index that has the SKU.
                        ' Example: ClientError offers with a normal pricing reply give False.
                        If myOsellerOfferList(index)(sku).status.Trim = "ClientError" Then
                            isClientErrorItemsUsed = True
                        End If

                        Dim usedOtherSellers As List(Of OtherSeller) = myOsellerOfferList(index)(sku).OtherSellerList

                        'Set newOtherSellers
                        If resMewResultCollect_w IsNot Nothing AndAlso resMewResultCollect_w.ResultDic.ContainsKey(sku) Then
                            If resMewResultCollect_w.ResultDic(sku).status.Trim = "ClientError" Then
                                isClientErrorItemsCollect = True
                            End If
                            ' A seller from the separate New list is added unless the list already
                            ' has one with the same ConditionAmazon and Price. Example: an
                            ' existing (1, 1500) blocks a New (1, 1500) but not a New (11, 1500).
                            For Each OS As OtherSeller In resMewResultCollect_w.ResultDic(sku).OtherSellerList
                                Dim isAddSeller As Boolean = True
                                For Each usedOs As OtherSeller In usedOtherSellers
                                    If usedOs.ConditionAmazon = OS.ConditionAmazon AndAlso usedOs.Price = OS.Price Then
                                        isAddSeller = False
                                        Exit For
                                    End If
                                Next
                                If isAddSeller Then
                                    addNewSellers.Add(OS)
                                End If
                            Next
                        End If

                        For Each addNewSeller As OtherSeller In addNewSellers
                            usedOtherSellers.Add(addNewSeller)
                        Next

                        ' Carts not held by the requester are appended without a duplicate check.
                        ' MWSsetOtherSellersForSyuppin differs here: it merges a cart into a
                        ' matching seller instead.
                        Try
                            'SetNewOtherSellers
                            If resMewResultCart_w IsNot Nothing AndAlso resMewResultCart_w.ResultDic(sku) IsNot Nothing Then
                                If resMewResultCart_w.ResultDic(sku).status.Trim = "ClientError" Then
                                    isClientErrorItemsNew = True
                                End If
                                Dim cg As GetCompetitivePricingForSKUResult = resMewResultCart_w.ResultDic(sku)
                                If Not cg.CartNew Is Nothing Then
                                    If Not cg.CartNew.isbelongsToRequester Then
                                        usedOtherSellers.Add(cg.CartNew)
                                    End If
                                End If

                                If Not cg.CartUsed Is Nothing Then
                                    If Not cg.CartUsed.isbelongsToRequester Then
                                        usedOtherSellers.Add(cg.CartUsed)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        For Each OS As OtherSeller In usedOtherSellers
                            If OS.isAmazon Then
                                isPriceOKOtherSellers.Add(OS)
                            End If
                        Next

                        ' With two or more Amazon entries, all of them are removed and the first
                        ' one found is appended again, so exactly one remains. A single Amazon
                        ' entry stays where it is.
                        If isPriceOKOtherSellers.Count > 1 Then
                            For Each OS As OtherSeller In isPriceOKOtherSellers
                                usedOtherSellers.Remove(OS)
                            Next
                            If isPriceOKOtherSellers.Count > 0 Then
                                usedOtherSellers.Add(isPriceOKOtherSellers(0)) ' One Amazon
                            End If
                        End If

                        ' Only the first index holding the SKU, Used when present, supplies the
                        ' stored list. Later indexes still run and modify their own lists, but the
                        ' ContainsKey guard skips them.
                        If Not responceSeller.ContainsKey(sku) Then
                            responceSeller.Add(sku, usedOtherSellers)
                        End If
                        If Not AmazonOnliedSellers.ContainsKey(sku) Then
                            AmazonOnliedSellers.Add(sku, isClientErrorItemsUsed And isClientErrorItemsCollect And isClientErrorItemsNew)
                        End If
                    End If
                Next

            Next

            ' Sorts each SKU's sellers by CreateSortPrice through parallel key and seller arrays.
            ' An empty seller list gives arrays declared with upper bound -1, which VB makes
            ' zero-length, so OtherSellers ends up empty.
            For Each sku As KeyValuePair(Of String, List(Of OtherSeller)) In responceSeller

                Dim RETgood As New GoodsOtherSeller
                Dim iSort_w(sku.Value.Count - 1) As Integer
                Dim oSort_w(sku.Value.Count - 1) As OtherSeller

                For index As Integer = 0 To sku.Value.Count - 1
                    iSort_w(index) = MwsResultClient.CreateSortPrice(sku.Value(index))
                    oSort_w(index) = sku.Value(index)
                Next
                Array.Sort(iSort_w, oSort_w)

                Dim oList_w As New List(Of OtherSeller)
                For Each oSeller_w As OtherSeller In oSort_w
                    oList_w.Add(oSeller_w)
                Next

                RETgood.OtherSellers = oList_w

                Dim isGetError As Boolean = False
                If AmazonOnliedSellers.TryGetValue(sku.Key, isGetError) Then
                    RETgood.isGetError = isGetError
                End If
                skuOsellers.Add(sku.Key, RETgood)
            Next

            ' Copies cart, offer counts, rank and category from the pricing reply for the same
            ' SKU. The status and AmazonAsin copies repeat for each list index and silently skip
            ' lists without the SKU. The last index holding it, Collectible when present,
            ' therefore wins.
            For Each RET_sku As KeyValuePair(Of String, GoodsOtherSeller) In skuOsellers
                For Each resMewResultCart_sku As KeyValuePair(Of String, GetCompetitivePricingForSKUResult) In resMewResultCart_w.ResultDic
                    For index As Integer = 0 To myOsellerOfferList.Count - 1
                        If RET_sku.Key = resMewResultCart_sku.Key Then
                            RET_sku.Value.CartNew = resMewResultCart_sku.Value.CartNew
                            RET_sku.Value.CartUsed = resMewResultCart_sku.Value.CartUsed
                            RET_sku.Value.UsedQuantity = resMewResultCart_sku.Value.OfferListingCountUsed
                            RET_sku.Value.CollectorQuantity = resMewResultCart_sku.Value.OfferListingCountCollectible
                            RET_sku.Value.NewQuantity = resMewResultCart_sku.Value.OfferListingCountNew
                            RET_sku.Value.AnyQuantity = resMewResultCart_sku.Value.OfferListingCountAny
                            RET_sku.Value.SalesRank1 = resMewResultCart_sku.Value.SalesRank1
                            RET_sku.Value.ProductCategoryId1 = resMewResultCart_sku.Value.ProductCategoryId1
                            Try
                                RET_sku.Value.GetLowestOfferListingsForASINStatus = myOsellerOfferList(index)(resMewResultCart_sku.Value.SKU).status
                            Catch ex As Exception
                            End Try
                            Try
                                RET_sku.Value.AmazonAsin = myOsellerOfferList(index)(resMewResultCart_sku.Value.SKU).AmazonAsin
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next
            Next

        Else

            ' MWS mode sends one Any request that includes the requester and one that excludes it.
            ' Comparing the two answers finds the requester's own listing.
            Dim resMewResultUsed As New GetLowestOfferListingsForSKUResponse(GetMWSResponseBody(1, "Any", False, asinList, ""))
            Dim resMewResult As New GetLowestOfferListingsForSKUResponse(GetMWSResponseBody(1, "Any", True, asinList, ""))

            ' A listing in the inclusive answer with no match, by feedback count and landed price,
            ' in the exclusive one is taken as the requester's. This only happens when the
            ' inclusive list is longer by exactly one. Example: 4 listings against 3 with one
            ' unmatched records that one; 5 against 3 records nothing. Either way the search stops
            ' at the first unmatched listing.
            For Each Ousellers As KeyValuePair(Of String, GetLowestOfferListingsForSKUResult) In resMewResultUsed.ResultDic
                Dim sku As String = Ousellers.Key
                Dim ol_useds As List(Of LowestOfferListing) = Ousellers.Value.LowestOfferListings
                Dim ol_news As List(Of LowestOfferListing) = resMewResult.ResultDic(sku).LowestOfferListings
                Dim isExisits As Boolean = False
                For Each ol_used As LowestOfferListing In ol_useds
                    isExisits = False
                    For Each ol_new As LowestOfferListing In ol_news
                        If ol_used.SellerFeedbackCount = ol_new.SellerFeedbackCount AndAlso ol_used.LandedPrice = ol_new.LandedPrice Then
                            isExisits = True
                            Exit For
                        End If
                    Next
                    If Not isExisits Then
                        If ol_useds.Count = ol_news.Count + 1 Then
                            skuOtherSellerList.Add(sku, ol_used.OSeller)
                        End If
                        Exit For
                    End If
                Next
            Next

            ' Condition-11 sellers are removed from the exclusive Any list. They come back from
            ' the New request below, through the duplicate check.
            For Each Ousellers As KeyValuePair(Of String, GetLowestOfferListingsForSKUResult) In resMewResult.ResultDic
                For index As Integer = Ousellers.Value.OtherSellerList.Count - 1 To 0 Step -1
                    Dim OS As OtherSeller = Ousellers.Value.OtherSellerList(index)
                    If OS.ConditionAmazon = 11 Then
                        Ousellers.Value.OtherSellerList.Remove(OS)
                    End If
                Next
            Next

            Dim resMewResultNew As New GetLowestOfferListingsForSKUResponse(GetMWSResponseBody(1, "New", True, asinList, ""))
            Dim resMewResultCart As New GetCompetitivePricingForSKUResponse(GetMWSResponseBody(2, "", True, asinList, ""))

            For Each sku As KeyValuePair(Of String, GetCompetitivePricingForSKUResult) In resMewResultCart.ResultDic
                If sku.Value.CartNew IsNot Nothing AndAlso resMewResultNew IsNot Nothing AndAlso resMewResultNew.ResultDic(sku.Key) IsNot Nothing Then
                    For Each msku As OtherSeller In resMewResultNew.ResultDic(sku.Key).OtherSellerList
                        If sku.Value.CartNew.Totalprice = msku.Totalprice Then
                            If msku.isAmazon Then
                                sku.Value.CartNew.isAmazon = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next

            Dim responceSeller As New Dictionary(Of String, List(Of OtherSeller))
            Dim isPriceOKOtherSellers As New List(Of OtherSeller)
            Dim addNewSellers As New List(Of OtherSeller)
            Dim AmazonOnliedSellers As New Dictionary(Of String, Boolean)

            ' Same merge as the SP-API branch, but with one Any list per SKU and the New request
            ' as the source of additions. SKUs with no Any result are skipped and get no entry in
            ' the output.
            For Each sku As String In SKUList
                If resMewResult Is Nothing OrElse resMewResult.ResultDic(sku) Is Nothing Then
                    Continue For
                End If

                Dim isClientErrorItemsUsed As Boolean = False
                Dim isClientErrorItemsCollect As Boolean = False
                Dim isClientErrorItemsNew As Boolean = False

                If resMewResult.ResultDic(sku).status.Trim = "ClientError" Then
                    isClientErrorItemsUsed = True
                End If

                Dim usedOtherSellers As List(Of OtherSeller) = resMewResult.ResultDic(sku).OtherSellerList
                addNewSellers.Clear()

                'Set newOtherSellers
                If resMewResultNew IsNot Nothing AndAlso resMewResultNew.ResultDic(sku) IsNot Nothing Then
                    If resMewResultNew.ResultDic(sku).status.Trim = "ClientError" Then
                        isClientErrorItemsCollect = True
                    End If
                    For Each OS As OtherSeller In resMewResultNew.ResultDic(sku).OtherSellerList
                        Dim isAddSeller As Boolean = True
                        For Each usedOs As OtherSeller In usedOtherSellers
                            If usedOs.ConditionAmazon = OS.ConditionAmazon AndAlso usedOs.Price = OS.Price Then
                                isAddSeller = False
                                Exit For
                            End If
                        Next
                        If isAddSeller Then
                            addNewSellers.Add(OS)
                        End If
                    Next
                End If

                For Each addNewSeller As OtherSeller In addNewSellers
                    usedOtherSellers.Add(addNewSeller)
                Next

                'SetNewOtherSellers
                If resMewResultCart IsNot Nothing AndAlso resMewResultCart.ResultDic(sku) IsNot Nothing Then
                    If resMewResultCart.ResultDic(sku).status.Trim = "ClientError" Then
                        isClientErrorItemsNew = True
                    End If
                    Dim cg As GetCompetitivePricingForSKUResult = resMewResultCart.ResultDic(sku)
                    If Not cg.CartNew Is Nothing Then
                        If Not cg.CartNew.isbelongsToRequester Then
                            usedOtherSellers.Add(cg.CartNew)
                        End If
                    End If

                    If Not cg.CartUsed Is Nothing Then
                        If Not cg.CartUsed.isbelongsToRequester Then
                            usedOtherSellers.Add(cg.CartUsed)
                        End If
                    End If
                End If

                isPriceOKOtherSellers.Clear()

                For Each OS As OtherSeller In usedOtherSellers
                    If OS.isAmazon Then
                        isPriceOKOtherSellers.Add(OS)
                    End If
                Next

                If isPriceOKOtherSellers.Count > 1 Then
                    For Each OS As OtherSeller In isPriceOKOtherSellers
                        usedOtherSellers.Remove(OS)
                    Next
                    If isPriceOKOtherSellers.Count > 0 Then
                        usedOtherSellers.Add(isPriceOKOtherSellers(0)) ' One Amazon
                    End If
                End If

                If Not responceSeller.ContainsKey(sku) Then
                    responceSeller.Add(sku, usedOtherSellers)
                End If
                If Not AmazonOnliedSellers.ContainsKey(sku) Then
                    AmazonOnliedSellers.Add(sku, isClientErrorItemsUsed And isClientErrorItemsCollect And isClientErrorItemsNew)
                End If

            Next

            For Each sku As KeyValuePair(Of String, List(Of OtherSeller)) In responceSeller

                Dim RETgood As New GoodsOtherSeller
                Dim iSort_w(sku.Value.Count - 1) As Integer
                Dim oSort_w(sku.Value.Count - 1) As OtherSeller

                For index As Integer = 0 To sku.Value.Count - 1
                    iSort_w(index) = MwsResultClient.CreateSortPrice(sku.Value(index))
                    oSort_w(index) = sku.Value(index)
                Next
                Array.Sort(iSort_w, oSort_w)

                Dim oList_w As New List(Of OtherSeller)
                For Each oSeller_w As OtherSeller In oSort_w
                    oList_w.Add(oSeller_w)
                Next

                RETgood.OtherSellers = oList_w
                Dim isGetError As Boolean = False
                If AmazonOnliedSellers.TryGetValue(sku.Key, isGetError) Then
                    RETgood.isGetError = isGetError
                End If
                skuOsellers.Add(sku.Key, RETgood)

            Next

            For Each RET_sku As KeyValuePair(Of String, GoodsOtherSeller) In skuOsellers
                For Each resMewResultCart_sku As KeyValuePair(Of String, GetCompetitivePricingForSKUResult) In resMewResultCart.ResultDic
                    If RET_sku.Key = resMewResultCart_sku.Key Then
                        RET_sku.Value.CartNew = resMewResultCart_sku.Value.CartNew
                        RET_sku.Value.CartUsed = resMewResultCart_sku.Value.CartUsed
                        RET_sku.Value.UsedQuantity = resMewResultCart_sku.Value.OfferListingCountUsed
                        RET_sku.Value.CollectorQuantity = resMewResultCart_sku.Value.OfferListingCountCollectible
                        RET_sku.Value.NewQuantity = resMewResultCart_sku.Value.OfferListingCountNew
                        RET_sku.Value.AnyQuantity = resMewResultCart_sku.Value.OfferListingCountAny
                        RET_sku.Value.SalesRank1 = resMewResultCart_sku.Value.SalesRank1
                        RET_sku.Value.ProductCategoryId1 = resMewResultCart_sku.Value.ProductCategoryId1
                        ' Status and AmazonAsin come from the exclusive Any result for the same
                        ' SKU.
                        RET_sku.Value.GetLowestOfferListingsForASINStatus = resMewResult.ResultDic(resMewResultCart_sku.Value.SKU).status
                        RET_sku.Value.AmazonAsin = resMewResult.ResultDic(resMewResultCart_sku.Value.SKU).AmazonAsin
                    End If
                Next
            Next

        End If

        ' Maps every input key to the merged result for its SKU part, or Nothing where there is
        ' none. Example: "ABC-1:15" receives the entry for "ABC-1". Two keys with the same SKU
        ' receive the same GoodsOtherSeller object. A repeated input key makes Dictionary.Add
        ' throw.
        Dim ERRskuOtherSellers As New Dictionary(Of String, GoodsOtherSeller)

        For Each check As String In SKUGoodsIDList
            ERRskuOtherSellers.Add(check, Nothing)
        Next

        Dim resultskuOtherSellers As New Dictionary(Of String, GoodsOtherSeller)

        For Each ERRsku_ As KeyValuePair(Of String, GoodsOtherSeller) In ERRskuOtherSellers
            If ERRsku_.Value Is Nothing Then
                For Each skuOsellers_ As KeyValuePair(Of String, GoodsOtherSeller) In skuOsellers
                    If skuOsellers_.Key = ERRsku_.Key.Split(":")(0) Then
                        resultskuOtherSellers.Add(ERRsku_.Key, skuOsellers_.Value)
                        Exit For
                    End If
                Next
            End If
        Next

        For Each resultskuOtherSellers_ As KeyValuePair(Of String, GoodsOtherSeller) In resultskuOtherSellers
            ERRskuOtherSellers(resultskuOtherSellers_.Key) = resultskuOtherSellers_.Value
        Next

        Return {ERRskuOtherSellers, skuOtherSellerList}

    End Function
    ''' <summary>
    ''' Returns an ASIN for a code. A 13-digit numeric code starting "9784" is converted locally
    ''' with UtilSymeren.ConvISBN, from the nine characters after the prefix. Mid is 1-based, so
    ''' "9784123456789" passes "412345678". Any other code is searched with getProductsForId, and
    ''' the first product's ASIN is returned. No match throws an ApplicationException naming the
    ''' code.
    ''' </summary>
    Public Shared Function getASIN(code As String) As String

        '余分な文字列を削除
        code = code.Replace("-", "")
        code = code.Replace("－", "")

        'JAN判定
        If code.Trim.Length = 13 AndAlso IsNumeric(code.Trim) Then
            If code.StartsWith("9784") Then
                Return UtilSymeren.ConvISBN(Mid(code, 4, 9))
            End If
        End If

        Dim prods As List(Of Product) = getProductsForId(code)

        If prods IsNot Nothing AndAlso prods.Count > 0 Then
            Return prods(0).ASIN
        End If
        Throw New ApplicationException("[" & code & "]がAmazonに存在しません。")

    End Function
    ''' <summary>
    ''' The products that the catalog holds for an ASIN, JAN or UPC code (the kind is told by getIdType),
    ''' searched on the seller's API (SP-API or MWS), whose answer ListMatchingProductsResponse reads.
    ''' </summary>
    Public Shared Function getProductsForId(code As String) As List(Of Product)
        Dim response As String = GetMWSResponseBody(6, "", False, code, getIdType(code))
        Return New ListMatchingProductsResponse(response, code).Products
    End Function
    ''' <summary>
    ''' Classifies a code by its trimmed length and content: ten letters or digits give "ASIN", 13
    ''' digits "JAN", 12 digits "UPC", and anything else an empty string. The ASIN test runs first,
    ''' so a ten-digit code such as "0123456789" is reported as ASIN.
    ''' </summary>
    Public Shared Function getIdType(code As String) As String
        Dim RET As String = String.Empty
        '全てはハイフン - と文字を排除してください。
        'アルファベットまたは数字のみで構成された 10 文字の種別はISBN-10 を示します。13 ケタの数字である ISBN なら、それは EAN 形式なので JAN を示します。
        Dim chkAsin As Regex = New Regex("[a-zA-Z0-9]{10,10}")
        If code.Trim.Length = 10 AndAlso chkAsin.IsMatch(code) Then
            RET = "ASIN"
        ElseIf code.Trim.Length = 13 AndAlso IsNumeric(code.Trim) Then
            RET = "JAN"
        ElseIf code.Trim.Length = 12 AndAlso IsNumeric(code.Trim) Then
            RET = "UPC"
        End If
        Return RET
    End Function

    ''' <summary>
    ''' Turns a batch keyed by product ID into GoodsInfo objects. MWSsetOtherSellersForSyuppin fills
    ''' the dictionary values in place, and each goods' key is rebuilt, through AsinPair for re-made
    ''' keys, to find its result. The shipping pass is like the one in getGoodsInfos, plus a
    ''' fallback to the result's own ShippingPrice. There is no common-shipping or own-offer pass.
    ''' Exceptions go to ErrorLog, and the partial list is returned.
    ''' </summary>
    Private Shared Function getGoodsInfosForSyuppin(ASINOtherSellerDic As Dictionary(Of String, GoodsOtherSeller), Goodses As List(Of Goods), OutLines As List(Of GoodsOutline), Regists As List(Of GoodsRegist), Optional AsinPair As Dictionary(Of String, String) = Nothing, Optional isSelvotroSyuppin As Boolean = False) As List(Of GoodsInfo)
        Dim RET As New List(Of GoodsInfo)
        Dim Key As String
        Dim BisGetError As Boolean = True
        Dim SKU As String

        Try

            If isSelvotroSyuppin Then
                MWSsetOtherSellersForSyuppin(ASINOtherSellerDic, isSelvotroSyuppin)
            Else
                MWSsetOtherSellersForSyuppin(ASINOtherSellerDic)
            End If

            For i As Integer = 0 To Goodses.Count - 1

                ' SKU holds the goods' product ID here, not its SKU, matching how the keys were
                ' built.
                SKU = Goodses(i).ProductId
                If AsinPair IsNot Nothing Then
                    ' The key must match the one built in MWSgetGoodsInfosForSelvotroSyuppin:
                    ' "NEWASIN:ASIN:GoodsID" for re-keyed goods, otherwise "ASIN:GoodsID",
                    ' upper-cased.
                    If AsinPair.ContainsKey(SKU.ToUpper & ":" & Goodses(i).GoodsID) Then
                        Key = AsinPair(SKU.ToUpper & ":" & Goodses(i).GoodsID).ToUpper & ":" & SKU.ToUpper & ":" & Goodses(i).GoodsID
                    Else
                        Key = SKU.ToUpper & ":" & Goodses(i).GoodsID
                    End If
                Else
                    Key = SKU.ToUpper & ":" & Goodses(i).GoodsID
                End If

                If ASINOtherSellerDic.ContainsKey(Key) Then
                    Dim gos As GoodsOtherSeller = ASINOtherSellerDic(Key)
                    If gos IsNot Nothing Then

                        OutLines(i) = gos.OutLine
                        Regists(i).HighPrice = Goodses(i).HighPrice
                        Regists(i).LowPrice = Goodses(i).LowPrice
                        Regists(i).Quantity = Goodses(i).Quantity
                        If gos.CartUsed IsNot Nothing AndAlso gos.CartUsed.isbelongsToRequester AndAlso (Goodses(i).Condition >= 1 AndAlso Goodses(i).Condition <= 4) Then
                            gos.isbelongsToRequester = True
                        Else
                            If gos.CartNew IsNot Nothing AndAlso gos.CartNew.isbelongsToRequester AndAlso Goodses(i).Condition = 11 Then
                                gos.isbelongsToRequester = True
                            End If
                        End If

                        ' Unlike getGoodsInfos, this does not copy AmazonAsin, so it stays Nothing
                        ' on these results.
                        Dim objGoodsInfo As New GoodsInfo(OutLines(i), gos, Regists(i), Goodses(i))
                        objGoodsInfo.isMWS = True
                        objGoodsInfo.status = gos.GetLowestOfferListingsForASINStatus
                        RET.Add(objGoodsInfo)
                    End If
                End If
            Next


            Dim deleteOtherSellers As New List(Of OtherSeller)

            For Each objGI In RET

                Dim isExistsNonPriceOKs As Boolean = False
                For Each OS In objGI.GoodsOtherSeller.OtherSellers
                    If OS.isPriceOK = False Then
                        isExistsNonPriceOKs = isExistsNonPriceOKs Or BisGetError
                        Dim Shipping As Integer = 0
                        If OS.isAmazon Or OS.IsFBA Then
                            Shipping = 0
                            OS.Totalprice = OS.Price + OS.ShippingPrice
                            OS.isPriceOK = True
                        Else
                            ' Same source order as in getGoodsInfos, each source tried only while
                            ' Shipping is 0 or below.
                            If (objGI.objGoods.ProductId IsNot Nothing AndAlso objGI.objGoods.ProductId.Trim.StartsWith("4")) Then
                                Shipping = SouryouBook
                            End If
                            If Shipping <= 0 AndAlso objGI.objGoods.getYobi("Category") IsNot Nothing Then
                                Shipping = getShippingPriceByCategory(objGI.objGoods.getYobi("Category"), False)
                            End If
                            If Shipping <= 0 AndAlso objGI.objGoods.getYobi("ShippingPrice") IsNot Nothing AndAlso IsNumeric(objGI.objGoods.getYobi("ShippingPrice")) Then
                                Shipping = CType(objGI.objGoods.getYobi("ShippingPrice"), Integer)
                            End If
                            ' Extra fallback: when the result's count is above 3 and its
                            ' ShippingPrice equals SouryouBook, SouryouDVD, SouryouMusic or
                            ' SouryouVideo, that ShippingPrice is used.
                            If Shipping <= 0 AndAlso objGI.GoodsOtherSeller.count > 3 AndAlso (objGI.GoodsOtherSeller.ShippingPrice = SouryouBook Or objGI.GoodsOtherSeller.ShippingPrice = SouryouDVD Or objGI.GoodsOtherSeller.ShippingPrice = SouryouMusic Or objGI.GoodsOtherSeller.ShippingPrice = SouryouVideo) Then
                                Shipping = objGI.GoodsOtherSeller.ShippingPrice
                            End If
                            If Shipping <= 0 AndAlso objGI.GoodsOtherSeller.ProductCategoryId1 IsNot Nothing Then
                                Shipping = getShippingPriceByCategory(objGI.GoodsOtherSeller.ProductCategoryId1, True)
                            End If
                            If Shipping > 0 Then
                                OS.ShippingPrice = Shipping
                                OS.Totalprice = OS.Price + OS.ShippingPrice
                                OS.isPriceOK = True
                            Else
                                OS.ShippingPrice = SouryouOther
                                OS.Totalprice = OS.Price + OS.ShippingPrice
                                OS.isPriceOK = False
                                deleteOtherSellers.Add(OS)
                            End If
                        End If
                    End If
                Next
                If deleteOtherSellers.Count > 0 Then
                    For Each delSeller As OtherSeller In deleteOtherSellers
                        objGI.GoodsOtherSeller.OtherSellers.Remove(delSeller)
                    Next
                End If
                deleteOtherSellers.Clear()

                If isExistsNonPriceOKs Then
                    Dim PriceSort As Integer() = New Integer(objGI.GoodsOtherSeller.OtherSellers.Count - 1) {}
                    Dim otherSellerSort As OtherSeller() = New OtherSeller(objGI.GoodsOtherSeller.OtherSellers.Count - 1) {}

                    For i As Integer = 0 To objGI.GoodsOtherSeller.OtherSellers.Count - 1
                        PriceSort(i) = MwsResultClient.CreateSortPrice(objGI.GoodsOtherSeller.OtherSellers(i))
                        otherSellerSort(i) = objGI.GoodsOtherSeller.OtherSellers(i)
                    Next

                    Array.Sort(Of Integer, OtherSeller)(PriceSort, otherSellerSort)

                    Dim otherSellerList As New List(Of OtherSeller)

                    For Each sortSeller As OtherSeller In otherSellerSort
                        otherSellerList.Add(sortSeller)
                    Next

                    objGI.GoodsOtherSeller.OtherSellers = otherSellerList
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
        End Try
        Return RET

    End Function
    ''' <summary>
    ''' Turns one stored offer row, with fields separated by "|", into a JSON offer object. Fields 1
    ''' to 8 are used and field 0 is not. 1 is SubCondition, 2 the listing amount, 3 shipping, 4
    ''' points and 5 the feedback count. 6 is multiplied by 24 for both hour limits; 7 and 8 equal
    ''' "1" for FBA and buy-box winner. Example: "N|new|1500|350|15|120|2|0|1" gives 48 hours, FBA
    ''' false, winner true. Fewer than nine fields throw IndexOutOfRangeException.
    ''' </summary>
    Private Shared Function createOfferJsonStr(src As String) As String
        ' Braces are doubled because String.Format would otherwise read them as placeholders.
        ' Fields 2 to 5 go in unquoted, so they must already be valid JSON numbers.
        Dim format As String = "{{""SubCondition"":""{0}"",  ""SellerFeedbackRating"":{{""FeedbackCount"":{1}}},  ""ShippingTime"":{{""availabilityType"": ""NOW"",""minimumHours"":{2},""maximumHours"":{3}}}, ""ListingPrice"":{{""CurrencyCode"": ""JPY"",""Amount"":{4}}}, ""Points"":{{""PointsNumber"":{5}}}, ""Shipping"":{{""CurrencyCode"":""JPY"",""Amount"":{6}}}, ""IsFulfilledByAmazon"":{7}, ""IsBuyBoxWinner"":{8}}}"
        Dim list As String() = src.Split("|"c)

        Return String.Format(format, {list(1), list(5), Int32.Parse(list(6)) * 24, Int32.Parse(list(6)) * 24, list(2), list(4), list(3), IIf("1".Equals(list(7)), True, False).ToString().ToLower(), IIf("1".Equals(list(8)), True, False).ToString().ToLower()})

    End Function

    ''' <summary>
    ''' Rebuilds offer responses for one ID from the TrnDayOffers table instead of requesting them.
    ''' Each row's Offers1 to Offers40 columns are grouped by first letter ("N", "U" or anything
    ''' else) into three JSON offer arrays. Each non-empty group becomes a
    ''' GetLowestOfferListingsForASINResponse, with ItemCondition 0, 1 or 2 respectively. Several
    ''' rows give several sets. Errors are logged, and whatever was built is returned.
    ''' </summary>
    Private Shared Function GetOffersInfo(id As String) As List(Of GetLowestOfferListingsForASINResponse)
        Dim RET As New List(Of GetLowestOfferListingsForASINResponse)
        Try
            ' Single quotes in the ID are doubled so that it stays inside the SQL string literal.
            Dim SQL As String = "SELECT * FROM TrnDayOffers WHERE ASIN='" & id.Replace("'", "''") & "';"
            Dim tbl_name As String = "TrnDayOffers"
            Dim ds As DataSet = ReadDBRam(SQL, tbl_name)
            If ds IsNot Nothing Then
                If ds.Tables(tbl_name).Rows.Count > 0 Then
                    ' The template takes the condition number twice and the ID twice. The caller
                    ' appends the Offers array and closes it with "}]", making a one-element JSON
                    ' array.
                    Dim header As String = "[{{""ItemCondition"":{0},""MarketplaceID"": ""A1VC38T7YXB528"",""ASIN"": ""{1}"",""status"": ""Success"",""Identifier"": {{  ""ItemCondition"":{2},  ""MarketplaceId"": ""A1VC38T7YXB528"",  ""ASIN"": ""{3}""}},"
                    For Each row As DataRow In ds.Tables(tbl_name).Rows
                        Dim strNormal As String = String.Empty
                        Dim strUsed As String = String.Empty
                        Dim strCollectible As String = String.Empty
                        For i As Integer = 1 To 40
                            Dim col As String = row("Offers" & i.ToString).ToString.Trim
                            If col IsNot String.Empty Then
                                If col.StartsWith("N") Then
                                    'normal
                                    If strNormal IsNot String.Empty Then
                                        strNormal &= ","
                                    End If
                                    strNormal &= createOfferJsonStr(col)

                                ElseIf col.StartsWith("U") Then
                                    'used
                                    If strUsed IsNot String.Empty Then
                                        strUsed &= ","
                                    End If
                                    strUsed &= createOfferJsonStr(col)
                                Else
                                    'Collectible
                                    If strCollectible IsNot String.Empty Then
                                        strCollectible &= ","
                                    End If
                                    strCollectible &= createOfferJsonStr(col)
                                End If
                            End If
                        Next
                        If strNormal IsNot String.Empty Then
                            Dim result As String = String.Format(header, {0, id, 0, id})
                            result = result & """Offers"":[" & strNormal & "]}]"
                            RET.Add(New GetLowestOfferListingsForASINResponse(result))
                        End If
                        If strUsed IsNot String.Empty Then
                            Dim result As String = String.Format(header, {1, id, 1, id})
                            result = result & """Offers"":[" & strUsed & "]}]"
                            RET.Add(New GetLowestOfferListingsForASINResponse(result))
                        End If
                        If strCollectible IsNot String.Empty Then
                            Dim result As String = String.Format(header, {2, id, 2, id})
                            result = result & """Offers"":[" & strCollectible & "]}]"
                            RET.Add(New GetLowestOfferListingsForASINResponse(result))
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            Return RET
        End Try
        Return RET
    End Function

    ''' <summary>
    ''' Fetches and merges offers for up to 20 keys; the first colon-separated part of each key is
    ''' the ID to request. It writes the merged GoodsOtherSeller into each key whose value is still
    ''' Nothing. A competitive-pricing request runs alongside the offer fetches. In SP-API mode
    ''' offers come from TrnDayOffers for a lone ID outside SelvotroSyuppin, otherwise from three
    ''' batch requests. MWS mode uses an Any and a New request.
    ''' </summary>
    Private Shared Sub MWSsetOtherSellersForSyuppin(ByRef ASINOtherSellerDic As Dictionary(Of String, GoodsOtherSeller), Optional isSelvotroSyuppin As Boolean = False)
        ' The limit counts keys, so 21 keys fail even when they name fewer IDs.
        If ASINOtherSellerDic.Count > 20 Then
            Throw New ApplicationException("２０個以上ＡＳＩＮが存在します。")
        End If

        Dim ASINList As New List(Of String)

        Dim AsinString As String = ""
        Dim characteristics As New Dictionary(Of String, Integer)()

        For Each Item As KeyValuePair(Of String, GoodsOtherSeller) In ASINOtherSellerDic
            ' Repeated IDs are filtered by a substring test on the growing comma list. The ID list
            ' keeps the order of the first keys.
            If Not AsinString.Contains(Item.Key.Split(":")(0)) Then
                ASINList.Add(Item.Key.Split(":")(0))
                AsinString &= Item.Key.Split(":")(0) & ","
            End If
        Next
        AsinString = AsinString.TrimEnd(",")

        Dim resMewResult_w As GetCompetitivePricingForASINResponse
        ' Started before the offer fetches so that the pricing request overlaps them. It is waited
        ' on just before its result is first read.
        Dim Task_getCartUsed = Task.Run(Sub()
                                            resMewResult_w = New GetCompetitivePricingForASINResponse(GetMWSResponseBody(4, "", True, AsinString, ""))
                                        End Sub
        )

        Dim resMewResultsUsed As New List(Of Dictionary(Of String, GetLowestOfferListingsForASINResult))
        Dim resMewResultUsed_w As GetLowestOfferListingsForASINResponse
        Dim resMewResultUsed_w2 As GetLowestOfferListingsForASINResponse
        Dim resMewResultCollect_w As GetLowestOfferListingsForASINResponse
        Dim usedReferenceInfoResult As GetLowestOfferListingsForASINResponse = Nothing
        Dim asinAnyFlgResult_w As GetLowestOfferListingsForASINResponse = Nothing
        Dim asinAnyFlgResult As GetLowestOfferListingsForASINResponse = Nothing
        Dim cartUsed As OtherSeller = Nothing

        If SpApiOAuthFlag Then
            Dim isGetUserd_w As Boolean = False
            Dim getOffersInfoList As List(Of GetLowestOfferListingsForASINResponse) = Nothing

            ' For a single ASIN outside SelvotroSyuppin, offers are first rebuilt from the
            ' TrnDayOffers table instead of being requested.
            If Not isSelvotroSyuppin Then
                If Not AsinString.Contains(",") Then
                    Try
                        getOffersInfoList = GetOffersInfo(AsinString)
                        For Each offersInfo In getOffersInfoList
                            ' The rebuilt body starts with the header, so these 16 characters read
                            ' ItemCondition":N; a New group gives ItemCondition":0. Condition 0
                            ' fills the New slots. Condition 1 fills the Used slot, and its first
                            ' cart seller becomes cartUsed. Condition 2 matches neither test.
                            ' Every group is still added to the merge lists.
                            Dim normalOrUsed = offersInfo.responseBody.Substring(3, 16)
                            If normalOrUsed.Contains("0") Then
                                resMewResultUsed_w2 = offersInfo.DeepCopy()
                                usedReferenceInfoResult = offersInfo.DeepCopy()
                                asinAnyFlgResult_w = offersInfo.DeepCopy()
                            End If
                            If normalOrUsed.Contains("1") Then
                                resMewResultUsed_w = offersInfo.DeepCopy()
                                For Each item As KeyValuePair(Of String, GetLowestOfferListingsForASINResult) In resMewResultUsed_w.ResultDic
                                    For Each seller As OtherSeller In item.Value.OtherSellerList
                                        If seller.isCart Then
                                            cartUsed = seller
                                            Exit For
                                        End If
                                    Next
                                Next
                            End If
                            resMewResultsUsed.Add(offersInfo.ResultDic)
                        Next
                        isGetUserd_w = True
                    Catch ex As Exception
                        ErrorLog("｢単一ASIN、DB(TrnDayOffer)から取得｣で例外発生。 " & ex.Message, True)
                    End Try
                End If
            End If

            ' Falls back to the three batch requests when the table path was not used, found
            ' nothing, or several IDs were asked for. OrElse stops before reading Count when the
            ' list is Nothing.
            If Not isGetUserd_w OrElse 1 > getOffersInfoList.Count OrElse AsinString.Contains(",") Then
                Dim Task_GetOffers = Task.Run(Sub()
                                                  Dim responseBody As String = UtilAzure.GetItemOffersBatch(AsinString, "", "Used")
                                                  resMewResultUsed_w = New GetLowestOfferListingsForASINResponse(responseBody)
                                              End Sub
)

                Dim Task_GetOffers2 = Task.Run(Sub()
                                                   Dim responseBody As String = UtilAzure.GetItemOffersBatch(AsinString, "", "New")
                                                   resMewResultUsed_w2 = New GetLowestOfferListingsForASINResponse(responseBody)
                                               End Sub
)
                Dim Task_GetOffers3 = Task.Run(Sub()
                                                   Dim responseBody As String = UtilAzure.GetItemOffersBatch(AsinString, "", "Collectible")
                                                   resMewResultCollect_w = New GetLowestOfferListingsForASINResponse(responseBody)
                                               End Sub
)

                Dim taskList7 As New List(Of Task)(New Task() {Task_GetOffers, Task_GetOffers2, Task_GetOffers3})

                Task.WaitAll(taskList7.ToArray)

                usedReferenceInfoResult = resMewResultUsed_w2.DeepCopy()

                ' A separate deep copy of the New result is added to the merge lists below, with
                ' the requester's rows removed by deleteMydata. The original New result keeps
                ' those rows.
                asinAnyFlgResult_w = resMewResultUsed_w2.DeepCopy()

                resMewResultsUsed.Add(resMewResultUsed_w.ResultDic)
                resMewResultsUsed.Add(resMewResultUsed_w2.ResultDic)
                resMewResultsUsed.Add(resMewResultCollect_w.ResultDic)
            End If

            If usedReferenceInfoResult IsNot Nothing Then
                For Each item As KeyValuePair(Of String, GetLowestOfferListingsForASINResult) In usedReferenceInfoResult.ResultDic
                    For Each myOsellerOffer As LowestOfferListing In item.Value.MyOfferList
                        For index As Integer = item.Value.LowestOfferListings.Count - 1 To 0 Step -1
                            If SellerID = item.Value.LowestOfferListings(index).sellID Then
                                item.Value.LowestOfferListings.RemoveAt(index)
                            End If
                        Next
                        For index As Integer = item.Value.OtherSellerList.Count - 1 To 0 Step -1
                            If SellerID = item.Value.OtherSellerList(index).sellID Then
                                item.Value.OtherSellerList.RemoveAt(index)
                            End If
                        Next
                    Next
                Next
            End If

        Else
            ' MWS mode makes one Any request that includes the requester; its answer is the base
            ' list of the merge.
            asinAnyFlgResult = New GetLowestOfferListingsForASINResponse(GetMWSResponseBody(3, "Any", False, AsinString, ""))
        End If

        If SpApiOAuthFlag Then

            If asinAnyFlgResult_w IsNot Nothing Then
                resMewResultsUsed.Add(asinAnyFlgResult_w.ResultDic)
                deleteMydata(New List(Of Dictionary(Of String, GetLowestOfferListingsForASINResult)) From {asinAnyFlgResult_w.ResultDic})
            End If
        Else
            ' MWS mode fetches New offers that exclude the requester; these are the source of
            ' additions in the merge.
            resMewResultUsed_w2 = New GetLowestOfferListingsForASINResponse(GetMWSResponseBody(3, "New", True, AsinString, ""))
        End If

        Task_getCartUsed.Wait()

        ' In the lone-ID table path, the used cart read from the stored offers replaces the
        ' pricing reply's used cart for that ID.
        If cartUsed IsNot Nothing And resMewResult_w IsNot Nothing Then
            If resMewResult_w.ResultDic(ASINList(0)) IsNot Nothing Then
                resMewResult_w.ResultDic(ASINList(0)).CartUsed = cartUsed
            End If
        End If

        For Each asin As KeyValuePair(Of String, GetCompetitivePricingForASINResult) In resMewResult_w.ResultDic
            If asin.Value.CartNew IsNot Nothing Then
                If resMewResultUsed_w2 IsNot Nothing AndAlso resMewResultUsed_w2.ResultDic(asin.Key) IsNot Nothing Then
                    For Each oseller As OtherSeller In resMewResultUsed_w2.ResultDic(asin.Key).OtherSellerList
                        If asin.Value.CartNew.Totalprice = oseller.Totalprice Then
                            If oseller.isAmazon Then
                                asin.Value.CartNew.isAmazon = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Next

        Dim responceSeller As New Dictionary(Of String, List(Of OtherSeller))
        Dim addNewSellers As New List(Of OtherSeller)

        ' For each ID, the merge walks every list that holds it: Used, New, Collectible, then the
        ' cleaned New copy in the batch path. New sellers with an unseen ConditionAmazon and Price
        ' pair are added. A cart matching an existing pair only passes its requester flag to that
        ' seller; a cart with no match is appended.
        If SpApiOAuthFlag Then
            For Each asin In ASINList
                For resultNo As Integer = 0 To resMewResultsUsed.Count - 1
                    If resMewResultsUsed IsNot Nothing AndAlso resMewResultsUsed(resultNo)(asin) IsNot Nothing Then
                        Dim usedOtherSellers As List(Of OtherSeller) = resMewResultsUsed(resultNo)(asin).OtherSellerList

                        addNewSellers.Clear()

                        If resMewResultUsed_w2 IsNot Nothing AndAlso resMewResultUsed_w2.ResultDic(asin) IsNot Nothing Then

                            For Each OS As OtherSeller In resMewResultUsed_w2.ResultDic(asin).OtherSellerList
                                Dim isAddSeller As Boolean = True
                                For Each usedOs As OtherSeller In usedOtherSellers
                                    If usedOs.ConditionAmazon = OS.ConditionAmazon AndAlso usedOs.Price = OS.Price Then
                                        isAddSeller = False
                                        Exit For
                                    End If
                                Next
                                If isAddSeller Then
                                    addNewSellers.Add(OS)
                                End If
                            Next
                        End If

                        For Each addNewSeller As OtherSeller In addNewSellers
                            usedOtherSellers.Add(addNewSeller)
                        Next

                        If resMewResult_w IsNot Nothing AndAlso resMewResult_w.ResultDic(asin) IsNot Nothing Then
                            Dim cg As GetCompetitivePricingForASINResult = resMewResult_w.ResultDic(asin)


                            If Not cg.CartNew Is Nothing Then
                                Dim isAddSeller As Boolean = True
                                For Each usedOs As OtherSeller In usedOtherSellers
                                    If usedOs.ConditionAmazon = cg.CartNew.ConditionAmazon AndAlso usedOs.Price = cg.CartNew.Price Then
                                        usedOs.isbelongsToRequester = cg.CartNew.isbelongsToRequester
                                        isAddSeller = False
                                        Exit For
                                    End If
                                Next
                                If isAddSeller Then
                                    usedOtherSellers.Add(cg.CartNew)
                                End If
                            End If

                            If Not cg.CartUsed Is Nothing Then
                                Dim isAddSeller As Boolean = True
                                For Each usedOs As OtherSeller In usedOtherSellers
                                    If usedOs.ConditionAmazon = cg.CartUsed.ConditionAmazon AndAlso usedOs.Price = cg.CartUsed.Price Then
                                        usedOs.isbelongsToRequester = cg.CartUsed.isbelongsToRequester
                                        isAddSeller = False
                                        Exit For
                                    End If
                                Next
                                If isAddSeller Then
                                    usedOtherSellers.Add(cg.CartUsed)
                                End If
                            End If
                        End If

                        ' Walking from the end, the first Amazon entry met, the one nearest the
                        ' end, is kept, and every earlier Amazon entry is removed. Iterating
                        ' backwards keeps the remaining indexes valid.
                        Dim isFirst_w As Boolean = True
                        For index As Integer = usedOtherSellers.Count - 1 To 0 Step -1
                            Dim OS = usedOtherSellers(index)
                            If OS.isAmazon Then
                                If isFirst_w Then
                                    ' ① Amazonの複数出品があった場合、1件目の出品を残し、2件目以降の出品を削除する
                                    isFirst_w = False
                                Else
                                    usedOtherSellers.Remove(OS)
                                End If
                            End If
                        Next

                        ' The first list for an ID is stored as it is. Sellers from later lists
                        ' are appended into that same list object when it does not already contain
                        ' them.
                        If responceSeller.ContainsKey(asin) Then
                            For Each addSeller As OtherSeller In usedOtherSellers
                                If Not responceSeller(asin).Contains(addSeller) Then
                                    responceSeller(asin).Add(addSeller)
                                End If
                            Next
                        Else
                            responceSeller.Add(asin, usedOtherSellers)
                        End If
                    End If
                Next
            Next
        Else

            ' MWS mode merges the single Any list with the New list and the carts in the same way.
            ' IDs without an Any result get no entry.
            For Each asin In ASINList
                If asinAnyFlgResult Is Nothing OrElse asinAnyFlgResult.ResultDic(asin) Is Nothing Then
                    Continue For
                End If

                Dim usedOtherSellers As List(Of OtherSeller) = asinAnyFlgResult.ResultDic(asin).OtherSellerList

                addNewSellers.Clear()

                If resMewResultUsed_w2 IsNot Nothing AndAlso resMewResultUsed_w2.ResultDic(asin) IsNot Nothing Then

                    For Each OS As OtherSeller In resMewResultUsed_w2.ResultDic(asin).OtherSellerList
                        Dim isAddSeller As Boolean = True
                        For Each usedOs As OtherSeller In usedOtherSellers
                            If usedOs.ConditionAmazon = OS.ConditionAmazon AndAlso usedOs.Price = OS.Price Then
                                isAddSeller = False
                                Exit For
                            End If
                        Next
                        If isAddSeller Then
                            addNewSellers.Add(OS)
                        End If
                    Next
                End If

                For Each addNewSeller As OtherSeller In addNewSellers
                    usedOtherSellers.Add(addNewSeller)
                Next

                If resMewResult_w IsNot Nothing AndAlso resMewResult_w.ResultDic(asin) IsNot Nothing Then
                    Dim cg As GetCompetitivePricingForASINResult = resMewResult_w.ResultDic(asin)

                    If Not cg.CartNew Is Nothing Then
                        Dim isAddSeller As Boolean = True
                        For Each usedOs As OtherSeller In usedOtherSellers
                            If usedOs.ConditionAmazon = cg.CartNew.ConditionAmazon AndAlso usedOs.Price = cg.CartNew.Price Then
                                usedOs.isbelongsToRequester = cg.CartNew.isbelongsToRequester
                                isAddSeller = False
                                Exit For
                            End If
                        Next
                        If isAddSeller Then
                            usedOtherSellers.Add(cg.CartNew)
                        End If
                    End If

                    If Not cg.CartUsed Is Nothing Then
                        Dim isAddSeller As Boolean = True
                        For Each usedOs As OtherSeller In usedOtherSellers
                            If usedOs.ConditionAmazon = cg.CartUsed.ConditionAmazon AndAlso usedOs.Price = cg.CartUsed.Price Then
                                usedOs.isbelongsToRequester = cg.CartUsed.isbelongsToRequester
                                isAddSeller = False
                                Exit For
                            End If
                        Next
                        If isAddSeller Then
                            usedOtherSellers.Add(cg.CartUsed)
                        End If
                    End If
                End If

                Dim isFirst_w As Boolean = True
                For index As Integer = usedOtherSellers.Count - 1 To 0 Step -1
                    Dim OS = usedOtherSellers(index)
                    If OS.isAmazon Then
                        If isFirst_w Then
                            ' ① Amazonの複数出品があった場合、1件目の出品を残し、2件目以降の出品を削除する
                            isFirst_w = False
                        Else
                            usedOtherSellers.Remove(OS)
                        End If
                    End If
                Next

                responceSeller.Add(asin, usedOtherSellers)

            Next
        End If

        Dim otherSellerList As New Dictionary(Of String, GoodsOtherSeller)

        For Each sku As KeyValuePair(Of String, List(Of OtherSeller)) In responceSeller
            Dim RETgood As New GoodsOtherSeller
            Dim iSort_w(sku.Value.Count - 1) As Integer
            Dim oSort_w(sku.Value.Count - 1) As OtherSeller

            For index As Integer = 0 To sku.Value.Count - 1
                iSort_w(index) = MwsResultClient.CreateSortPrice(sku.Value(index))
                oSort_w(index) = sku.Value(index)
                ' ShippingPrice ends up as the last positive shipping value in the unsorted list.
                ' Example: shipping 0, 350, 400 gives 400.
                If sku.Value(index).ShippingPrice > 0 Then
                    RETgood.ShippingPrice = sku.Value(index).ShippingPrice
                End If
            Next

            Array.Sort(iSort_w, oSort_w)

            Dim oList_w As New List(Of OtherSeller)
            Dim oSeller As OtherSeller = Nothing
            For Each oSeller_w As OtherSeller In oSort_w

                ' After sorting, a seller is kept only when it differs from the previously kept
                ' one in price, feedback, FBA, hours, condition, total or Amazon flag. Identical
                ' offers that sort next to each other collapse to one.
                If oSeller Is Nothing OrElse (oSeller IsNot Nothing AndAlso (
                            oSeller.Price <> oSeller_w.Price Or
                            oSeller.Feedback <> oSeller_w.Feedback Or
                            oSeller.IsFBA <> oSeller_w.IsFBA Or
                            oSeller.MaximumHours <> oSeller_w.MaximumHours Or
                            oSeller.MinimumHours <> oSeller_w.MinimumHours Or
                            oSeller.ConditionSymeren <> oSeller_w.ConditionSymeren Or
                            oSeller.Totalprice <> oSeller_w.Totalprice Or
                            oSeller.isAmazon <> oSeller_w.isAmazon)) Then
                    oList_w.Add(oSeller_w)
                    oSeller = oSeller_w
                End If
            Next
            RETgood.OtherSellers = oList_w
            otherSellerList.Add(sku.Key, RETgood)
            ' For a lone ID, the pricing reply's any-condition count is replaced by the number of
            ' sellers left after de-duplication. That number is then copied into AnyQuantity
            ' below.
            If ASINList.Count = 1 AndAlso resMewResult_w IsNot Nothing AndAlso resMewResult_w.ResultDic(ASINList(0)) IsNot Nothing Then
                resMewResult_w.ResultDic(ASINList(0)).OfferListingCountAny = RETgood.OtherSellers.Count
            End If
        Next

        If SpApiOAuthFlag Then

            ' Copies cart, counts, rank and category from the pricing reply for each ID. The
            ' status copy repeats for every merge list, so the last list supplies it; in the batch
            ' path that is the cleaned New copy.
            For Each RET_sku As KeyValuePair(Of String, GoodsOtherSeller) In otherSellerList
                For Each resMewResultCart_sku As KeyValuePair(Of String, GetCompetitivePricingForASINResult) In resMewResult_w.ResultDic
                    For resultNo As Integer = 0 To resMewResultsUsed.Count - 1
                        If RET_sku.Key = resMewResultCart_sku.Key Then
                            RET_sku.Value.CartNew = resMewResultCart_sku.Value.CartNew
                            RET_sku.Value.CartUsed = resMewResultCart_sku.Value.CartUsed
                            RET_sku.Value.UsedQuantity = resMewResultCart_sku.Value.OfferListingCountUsed
                            RET_sku.Value.CollectorQuantity = resMewResultCart_sku.Value.OfferListingCountCollectible
                            RET_sku.Value.NewQuantity = resMewResultCart_sku.Value.OfferListingCountNew
                            RET_sku.Value.AnyQuantity = resMewResultCart_sku.Value.OfferListingCountAny
                            RET_sku.Value.SalesRank1 = resMewResultCart_sku.Value.SalesRank1
                            RET_sku.Value.ProductCategoryId1 = resMewResultCart_sku.Value.ProductCategoryId1
                            RET_sku.Value.GetLowestOfferListingsForASINStatus = resMewResultsUsed(resultNo)(resMewResultCart_sku.Value.ASIN).status
                        End If
                    Next
                Next
            Next

        Else

            For Each RET_sku As KeyValuePair(Of String, GoodsOtherSeller) In otherSellerList
                For Each resMewResultCart_sku As KeyValuePair(Of String, GetCompetitivePricingForASINResult) In resMewResult_w.ResultDic
                    If RET_sku.Key = resMewResultCart_sku.Key Then
                        RET_sku.Value.CartNew = resMewResultCart_sku.Value.CartNew
                        RET_sku.Value.CartUsed = resMewResultCart_sku.Value.CartUsed
                        RET_sku.Value.UsedQuantity = resMewResultCart_sku.Value.OfferListingCountUsed
                        RET_sku.Value.CollectorQuantity = resMewResultCart_sku.Value.OfferListingCountCollectible
                        RET_sku.Value.NewQuantity = resMewResultCart_sku.Value.OfferListingCountNew
                        RET_sku.Value.AnyQuantity = resMewResultCart_sku.Value.OfferListingCountAny
                        RET_sku.Value.SalesRank1 = resMewResultCart_sku.Value.SalesRank1
                        RET_sku.Value.ProductCategoryId1 = resMewResultCart_sku.Value.ProductCategoryId1
                        RET_sku.Value.GetLowestOfferListingsForASINStatus = asinAnyFlgResult.ResultDic(resMewResultCart_sku.Value.ASIN).status
                    End If
                Next
            Next

        End If

        Dim resultskuOtherSellers As New Dictionary(Of String, GoodsOtherSeller)

        ' Writes results only into keys still holding Nothing, matched by the part before the
        ' first colon; "B000Y:B000X:15" takes the result for B000Y. Keys sharing an ID share one
        ' GoodsOtherSeller object. Keys whose ID got no result stay Nothing.
        For Each ERRsku_ As KeyValuePair(Of String, GoodsOtherSeller) In ASINOtherSellerDic
            If ERRsku_.Value Is Nothing Then
                For Each goodsOtherSellerDic As KeyValuePair(Of String, GoodsOtherSeller) In otherSellerList
                    If goodsOtherSellerDic.Key = ERRsku_.Key.Split(":")(0) Then
                        resultskuOtherSellers.Add(ERRsku_.Key, goodsOtherSellerDic.Value)
                        Exit For
                    End If
                Next
            End If
        Next

        For Each result As KeyValuePair(Of String, GoodsOtherSeller) In resultskuOtherSellers
            ASINOtherSellerDic(result.Key) = result.Value
        Next

    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Looks up catalogue data for the registered product ID, then offers for the ASIN that lookup
    ''' found. Failures are logged, which can leave GoodsOtherSeller as Nothing.
    ''' </summary>
    Public Sub New(_GoodsRegist As GoodsRegist)
        objGoodsRegist = _GoodsRegist
        objGoods = New Goods
        objGoodsOutline = New GoodsOutline

        Try
            ' GetMWSGoodsData fills objGoods through its ByRef parameter and sets ProductId to the
            ' ASIN it found. The offer lookup then uses that ASIN, not the registered product ID,
            ' and also writes the sales rank into the outline.
            objGoodsOutline = GetMWSGoodsData(objGoodsRegist.ProductId, objGoodsRegist.ProuctIdType, objGoods)
            If objGoodsOutline IsNot Nothing Then
                Dim objGIs As GoodsInfo = MWSgetGoodsInfosForNSyupin(objGoods.ProductId, objGoods, objGoodsOutline)
                If objGIs IsNot Nothing Then
                    objGoodsOtherSeller = objGIs.objGoodsOtherSeller
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves objGoods Nothing. The batch methods use the four-argument form instead, because they
    ''' read objGoods when matching results and setting prices.
    ''' </summary>
    Public Sub New(GoodsOutline As GoodsOutline, GoodsOtherSeller As GoodsOtherSeller, GoodsRegist As GoodsRegist)
        objGoodsOutline = GoodsOutline
        objGoodsOtherSeller = GoodsOtherSeller
        objGoodsRegist = GoodsRegist
    End Sub

    Public Sub New(GoodsOutline As GoodsOutline, GoodsOtherSeller As GoodsOtherSeller, GoodsRegist As GoodsRegist, _objGOods As Goods)
        objGoodsOutline = GoodsOutline
        objGoodsOtherSeller = GoodsOtherSeller
        objGoodsRegist = GoodsRegist
        objGoods = _objGOods
    End Sub

    Public ReadOnly Property GoodsOutline As GoodsOutline
        Get
            Return objGoodsOutline
        End Get
    End Property

    Public ReadOnly Property GoodsOtherSeller As GoodsOtherSeller
        Get
            Return objGoodsOtherSeller
        End Get
    End Property

    Public ReadOnly Property GoodsRegist As GoodsRegist
        Get
            Return objGoodsRegist
        End Get
    End Property

    ''' <summary>
    ''' Reads a GoodsOutline from an XML product element by tag name. Tags that share a field are
    ''' read in sequence, and the last one present wins. Maker comes from Publisher, Studio, Label,
    ''' Manufacturer; author from Author, Director, Artist, Platform; date from PublicationDate,
    ''' ReleaseDate. strOtherAuthor is never assigned and is passed as Nothing.
    ''' </summary>
    Public Shared Function GetGoodsContent(doc As Xml.XmlElement) As GoodsOutline

        Dim strTitle As String
        Dim strMaker As String
        Dim strProductGroup As String
        Dim strAuthor As String
        Dim strOtherAuthor As String
        Dim strPublishDate As String
        Dim intPrice As Integer
        Dim strRank As Integer
        Dim strTotalReviews As String
        Dim dblAverageRating As Double
        Dim strImgaepath As String
        Dim strASIN As String
        With doc
            If doc.GetElementsByTagName("ProductGroup").Item(0) IsNot Nothing Then
                strProductGroup = doc.GetElementsByTagName("ProductGroup").Item(0).InnerText
            End If
            'Publisher 出版社
            If doc.GetElementsByTagName("Publisher").Item(0) IsNot Nothing Then
                strMaker = doc.GetElementsByTagName("Publisher").Item(0).InnerText
            End If
            'Author 著者
            If doc.GetElementsByTagName("Author").Item(0) IsNot Nothing Then
                strAuthor = doc.GetElementsByTagName("Author").Item(0).InnerText
            End If
            '発売日
            If doc.GetElementsByTagName("PublicationDate").Item(0) IsNot Nothing Then
                strPublishDate = doc.GetElementsByTagName("PublicationDate").Item(0).InnerText
            End If
            'Studio 出版社
            If doc.GetElementsByTagName("Studio").Item(0) IsNot Nothing Then
                strMaker = doc.GetElementsByTagName("Studio").Item(0).InnerText
            End If
            'Director 著者
            If doc.GetElementsByTagName("Director").Item(0) IsNot Nothing Then
                strAuthor = doc.GetElementsByTagName("Director").Item(0).InnerText
            End If
            '発売日
            If doc.GetElementsByTagName("ReleaseDate").Item(0) IsNot Nothing Then
                strPublishDate = doc.GetElementsByTagName("ReleaseDate").Item(0).InnerText
            End If
            'Label
            If doc.GetElementsByTagName("Label").Item(0) IsNot Nothing Then
                strMaker = doc.GetElementsByTagName("Label").Item(0).InnerText
            End If
            'Artist
            If doc.GetElementsByTagName("Artist").Item(0) IsNot Nothing Then
                strAuthor = doc.GetElementsByTagName("Artist").Item(0).InnerText
            End If
            If doc.GetElementsByTagName("Platform").Item(0) IsNot Nothing Then
                strAuthor = doc.GetElementsByTagName("Platform").Item(0).InnerText
            End If
            'Manufacturer
            If doc.GetElementsByTagName("Manufacturer").Item(0) IsNot Nothing Then
                strMaker = doc.GetElementsByTagName("Manufacturer").Item(0).InnerText
            End If
            '===============================================================================================
            If doc.GetElementsByTagName("Title").Item(0) IsNot Nothing Then
                strTitle = doc.GetElementsByTagName("Title").Item(0).InnerText
                ' Single quotes in the title are doubled before it is stored.
                strTitle = Replace(strTitle, "'", "''", Compare:=CompareMethod.Text)
            End If

            Dim dblHeight As Double
            Dim dblLength As Double
            Dim dblWidth As Double
            Dim intWeight As Integer
            '価格
            If doc.GetElementsByTagName("FormattedPrice").Item(0) IsNot Nothing Then
                Dim tmpPrice As String
                tmpPrice = doc.GetElementsByTagName("FormattedPrice").Item(0).InnerText
                ' Every non-digit is stripped before parsing, so "￥1,980" becomes 1980. Values at
                ' or above Integer.MaxValue are capped. Text left empty is logged and replaced by
                ' 5000.
                Dim regexRemoveSeparator As Regex = New Regex("[^\d]")
                tmpPrice = regexRemoveSeparator.Replace(tmpPrice, "")
                If IsNumeric(tmpPrice) Then
                    If tmpPrice >= Integer.MaxValue Then
                        intPrice = Integer.MaxValue
                    Else
                        intPrice = CType(tmpPrice, Integer)
                    End If
                Else
                    ErrorLog("GoodsInfo.GetGoodsContentのIsNumeric(tmpPrice)" & "で失敗：" & (tmpPrice), False)
                    intPrice = 5000
                End If
            End If
            'ISBN
            If doc.GetElementsByTagName("ASIN").Item(0) IsNot Nothing Then
                strASIN = doc.GetElementsByTagName("ASIN").Item(0).InnerText
            End If
            'SalesRank
            If doc.GetElementsByTagName("SalesRank").Item(0) IsNot Nothing Then
                strRank = CType(doc.GetElementsByTagName("SalesRank").Item(0).InnerText, Integer)
            End If
            'strTotalReviews
            If doc.GetElementsByTagName("TotalReviews").Item(0) IsNot Nothing Then
                strTotalReviews = doc.GetElementsByTagName("TotalReviews").Item(0).InnerText
            End If
            'dblAverageRating
            If doc.GetElementsByTagName("AverageRating").Item(0) IsNot Nothing Then
                dblAverageRating = CType(doc.GetElementsByTagName("AverageRating").Item(0).InnerText, Double)
            End If
            '画像
            If doc.GetElementsByTagName("MediumImage").Item(0) IsNot Nothing Then
                strImgaepath = CType(doc.GetElementsByTagName("MediumImage").Item(0), System.Xml.XmlElement).GetElementsByTagName("URL").Item(0).InnerText
            End If
            Dim strBinding As String
            If doc.GetElementsByTagName("Binding").Item(0) IsNot Nothing Then
                strBinding = doc.GetElementsByTagName("Binding").Item(0).InnerText
            End If
            Try
                If doc.GetElementsByTagName("ns2:PackageDimensions").Count() > 0 Then
                    Dim lstPkgDim As Xml.XmlNodeList = doc.GetElementsByTagName("ns2:PackageDimensions")
                    For Each packageDimensions As Xml.XmlElement In lstPkgDim
                        If packageDimensions.GetElementsByTagName("ns2:Height")(0) IsNot Nothing Then
                            ' Inches become centimetres rounded up to one decimal: 5.3 gives
                            ' 134.62 tenths, rounded up to 135, so 13.5. Weight turns pounds into
                            ' grams, rounded up, so 1.2 becomes 545. A missing element gives 0.
                            ' With several PackageDimensions elements, the last one wins.
                            dblHeight = (CType(packageDimensions.GetElementsByTagName("ns2:Height")(0).InnerText.Trim(), Double) * 2.54 * 10)
                            dblHeight = Math.Ceiling(dblHeight) / 10
                        Else
                            dblHeight = 0
                        End If

                        If packageDimensions.GetElementsByTagName("ns2:Length")(0) IsNot Nothing Then
                            dblLength = (CType(packageDimensions.GetElementsByTagName("ns2:Length")(0).InnerText.Trim(), Double) * 2.54 * 10)
                            dblLength = Math.Ceiling(dblLength) / 10
                        Else
                            dblLength = 0
                        End If

                        If packageDimensions.GetElementsByTagName("ns2:Width")(0) IsNot Nothing Then
                            dblWidth = (CType(packageDimensions.GetElementsByTagName("ns2:Width")(0).InnerText.Trim(), Double) * 2.54 * 10)
                            dblWidth = Math.Ceiling(dblWidth) / 10
                        Else
                            dblWidth = 0
                        End If
                        If packageDimensions.GetElementsByTagName("ns2:Weight")(0) IsNot Nothing Then
                            intWeight = CInt(Math.Ceiling(CType(packageDimensions.GetElementsByTagName("ns2:Weight")(0).InnerText.Trim(), Double) * 453.592))
                        Else
                            intWeight = 0
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Dimension errors are only logged, and values read before the error are kept.
                ErrorLog("[PackageDimensions]でエラー発生" & vbNewLine & ex.ToString, False)
            End Try
            Return New GoodsOutline(strTitle, strMaker, strAuthor, strOtherAuthor, strPublishDate, intPrice, strRank, dblAverageRating, CType(strTotalReviews, Integer), strImgaepath, strProductGroup, 1, strASIN, dblHeight, dblLength, dblWidth, intWeight, strBinding)
        End With

    End Function
    ''' <summary>
    ''' Searches the catalogue for a code with UtilAzure.SearchCatalogItems and parses the products.
    ''' With no products it retries through getProductsForId. If every product is an eBook it
    ''' re-queries with the first one's ASIN, and several products are ordered newest publication
    ''' date first. The first product fills the returned outline and, through GS, the goods' title,
    ''' product ID, ID type and PurchaseDay. Search or parse failures are logged, and Nothing is
    ''' returned with GS untouched.
    ''' </summary>
    Public Shared Function GetMWSGoodsData(Value As String, IdType As Integer, ByRef GS As Goods) As GoodsOutline
        Dim GO As GoodsOutline = Nothing
        Dim ResponseString As String = String.Empty
        Try
            ResponseString = UtilAzure.SearchCatalogItems(Value, IdType)
        Catch ex As Exception
            ErrorLog("Ex at: SearchCatalogItemsRes. Msg: " & ex.Message, True)
            Return GO
        End Try

        Dim matchingResponse As ListMatchingProductsResponse
        Try
            matchingResponse = New ListMatchingProductsResponse(ResponseString, Value)
        Catch ex As Exception
            ErrorLog("Ex at: ListMatchingProductsResponse. Msg: " & ex.Message, True)
            Return GO
        End Try
        ' The fallback first waits through WaitProductMWS(4). A throttled reply calls
        ' Throttled(4); any other error is ignored, and the product list stays empty.
        If matchingResponse.Products.Count() <= 0 Then
            Try
                UtilSymeren.WaitProductMWS(4)
                matchingResponse.Products = getProductsForId(Value)

            Catch ex As Exception
                If ex.Message.Contains("Request is throttled") Then
                    Throttled(4)
                End If
            End Try
        End If

        If matchingResponse.Products.Count() <= 0 Then
            Return GO
        End If

        Dim BookCheckFlg As Boolean = True
        For Each pro As Product In matchingResponse.Products
            ' ProductGroup is compared case-insensitively through ToLower. A missing group counts
            ' as not an eBook, so a single ordinary product keeps the original list.
            If Not If(pro.ProductGroup, "").ToLower.Contains("ebooks") Then
                BookCheckFlg = False
                Exit For
            End If
        Next

        If BookCheckFlg Then
            ' The eBook re-query passes 0 as the item condition and no ID type, and replaces the
            ' whole product list with its answer.
            Dim listProductAny As String = GetMWSResponseBody(6, 0, False, matchingResponse.Products(0).ASIN, "")
            matchingResponse = New ListMatchingProductsResponse(listProductAny, matchingResponse.Products(0).ASIN)
        End If

        If matchingResponse.Products.Count() >= 2 Then
            ' The null-conditional x?. lets a missing product sort as having no date instead of
            ' throwing.
            matchingResponse.Products = matchingResponse.Products.OrderByDescending(Function(x) x?.PublicationDate).ToList()
        End If

        Dim strTitle As String
        Dim strMaker As String
        Dim strauthor As String
        Dim strPublishDate As String
        Dim intPrice As Integer
        Dim ImageUrl As String
        Dim strProductGroup As String
        Dim strAsin As String
        Dim strBinding As String
        Dim dblHeight As Double
        Dim dblLength As Double
        Dim dblWidth As Double
        Dim intWeight As Integer

        strTitle = matchingResponse.Products(0).Title
        strMaker = matchingResponse.Products(0).Publisher
        If matchingResponse.Products(0).Creators.Count > 0 Then
            strauthor = matchingResponse.Products(0).Creators(0)
        End If
        strPublishDate = matchingResponse.Products(0).PublicationDate.ToString
        intPrice = matchingResponse.Products(0).ListPrice
        ImageUrl = matchingResponse.Products(0).SmallImageURL
        strProductGroup = matchingResponse.Products(0).ProductGroup
        strAsin = matchingResponse.Products(0).ASIN
        strBinding = matchingResponse.Products(0).Binding
        dblHeight = matchingResponse.Products(0).PackageHeight
        dblLength = matchingResponse.Products(0).PackageLength
        dblWidth = matchingResponse.Products(0).PackageWidth
        intWeight = matchingResponse.Products(0).PackageWeight
        GO = New GoodsOutline(strTitle, strMaker, strauthor, "", strPublishDate, intPrice, 0, 0, 0, ImageUrl, strProductGroup, IdType, strAsin, dblHeight, dblLength, dblWidth, intWeight, strBinding)
        GS.Title = strTitle
        GS.ProductId = strAsin
        GS.ProductIdType = IdType
        GS.PurchaseDay = CType("#" + strPublishDate + "#", Date)

        Return GO
    End Function
    ''' <summary>
    ''' Looks up offers for a single ASIN, as goods ID 0 under the upper-cased key "ASIN:0". It sets
    ''' _Goods.GoodsID to 0 and ProductId to the ASIN, then runs getGoodsInfosForSyuppin without the
    ''' SelvotroSyuppin flag, so the TrnDayOffers path applies. It returns the first result, or
    ''' Nothing for an empty ASIN or no result. The result's sales rank is written into _GO.Rank.
    ''' </summary>
    Public Shared Function MWSgetGoodsInfosForNSyupin(_ASIN As String, ByRef _Goods As Goods, ByRef _GO As GoodsOutline) As GoodsInfo
        Dim ResultList As New List(Of GoodsInfo)
        Dim Result As GoodsInfo = Nothing

        Dim Regists As New List(Of GoodsRegist)
        Dim OutLines As New List(Of GoodsOutline)
        Dim SKUs As New List(Of String)
        Dim ASINOtherSellerDic As New Dictionary(Of String, GoodsOtherSeller)
        Dim Goodses As New List(Of Goods)

        ResultList.Clear()
        Regists.Clear()
        OutLines.Clear()
        Goodses.Clear()

        If _ASIN.Length > 0 Then
            _Goods.GoodsID = 0
            _Goods.ProductId = _ASIN
            Regists.Add(New GoodsRegist(_Goods))
            OutLines.Add(New GoodsOutline)
            Goodses.Add(_Goods)
            SKUs.Add(_ASIN & ":" & 0)
            For Each value As String In SKUs
                ASINOtherSellerDic.Add(value.ToUpper, Nothing)
            Next
            ResultList = getGoodsInfosForSyuppin(ASINOtherSellerDic, Goodses, OutLines, Regists)
        End If
        If ResultList IsNot Nothing AndAlso ResultList.Count > 0 Then
            Result = ResultList(0)
            If ASINOtherSellerDic.ContainsKey(_ASIN.ToUpper & ":" & 0) Then
                Dim Setsu As GoodsOtherSeller = ASINOtherSellerDic(_ASIN.ToUpper & ":" & 0)
                _GO.Rank = Setsu.SalesRank1
            End If
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Removes every row carrying SellerID from both listing collections of each entry. Iterating
    ''' backwards stops RemoveAt from skipping the row after a removed one. Unlike the inline
    ''' removals, this one does not require a non-empty MyOfferList.
    ''' </summary>
    Private Shared Sub deleteMydata(deleteList As List(Of Dictionary(Of String, GetLowestOfferListingsForASINResult)))
        For index As Integer = 0 To deleteList.Count - 1
            For Each asinQ As KeyValuePair(Of String, GetLowestOfferListingsForASINResult) In deleteList(index)
                For seller As Integer = asinQ.Value.LowestOfferListings.Count - 1 To 0 Step -1
                    If SellerID = asinQ.Value.LowestOfferListings(seller).sellID Then
                        asinQ.Value.LowestOfferListings.RemoveAt(seller)
                    End If
                Next
                For seller As Integer = asinQ.Value.OtherSellerList.Count - 1 To 0 Step -1
                    If SellerID = asinQ.Value.OtherSellerList(seller).sellID Then
                        asinQ.Value.OtherSellerList.RemoveAt(seller)
                    End If
                Next
            Next
        Next
    End Sub

End Class
End Namespace
