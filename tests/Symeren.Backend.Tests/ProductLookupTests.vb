Imports Symeren

''' <summary>
''' Product look-ups as the listing and price jobs make them over SP-API: 通常出品's search (GoodsInfo.GetMWSGoodsData)
''' and 価格最適化's offers (UtilAzure.GetItemOffersBatch read by GetLowestOfferListingsForASINResponse).
''' </summary>
<Collection("backend")>
Public Class ProductLookupTests

    ''' <summary>
    ''' Each test gets a new instance, so these shared settings sign in over SP-API under
    ''' A4LOOKUPSELLER before every test. One test later replaces the seller id.
    ''' </summary>
    Public Sub New(fixture As BackendFixture)
        UtilSymeren.SymerenFolder = fixture.WorkDir
        UtilSymeren.SellerID = "A4LOOKUPSELLER"
        UtilSymeren.MWSAuthToken = "amzn.mws.test-token"
        UtilSymeren.SpApiOAuthFlag = True
        UtilSymeren.SpApiRefreshToken = "Atzr|test-refresh-token"
    End Sub

    <Fact>
    Public Sub SearchByJanFindsTheCatalogItem()
        Dim gs As New Goods With {.Yobi = ""}

        ' The call looks up the 13-digit code with product id type 4. Besides returning the
        ' catalog outline, it writes the catalog item's 10-character code into gs.ProductId.
        Dim outline As GoodsOutline = GoodsInfo.GetMWSGoodsData("9784101010014", 4, gs)

        Assert.NotNull(outline)
        Assert.Equal("こころ (新潮文庫)", outline.Title)
        Assert.Equal("4101010013", gs.ProductId)
    End Sub

    <Fact>
    Public Sub GoodsRegisteredByJanGetTheOffersOfTheirAsin()
        ' As 通常出品 (frmSyuppin) looks up a registered item: the catalog item by its JAN, then the offers for its ASIN.
        Dim info As New GoodsInfo(New GoodsRegist With {.ProductId = "9784101010014", .ProuctIdType = 4, .Condition = 3})

        Assert.Equal("4101010013", info.GoodsOutline.ASIN)
        Assert.Contains(info.GoodsOtherSeller.OtherSellers, Function(s) s.sellID = "A2OTHER" AndAlso s.Price = 300)
    End Sub

    <Fact>
    Public Sub OffersSeparateTheSellersOwnListingFromOtherSellers()
        UtilSymeren.ExhibitUpload(New List(Of Goods) From {
            New Goods With {.SKU = "SKU-OWN-1", .ProductId = "9784101010014", .ProductIdType = 4, .CurrentPrice = 700, .Quantity = 1,
                            .Condition = 3, .OverSeaShip = 11, .Comment = "", .Yobi = ""}}, "EntryGoods.txt", False)

        ' The offers are asked for by ASIN in Used condition. The response object parses them into
        ' ResultDic, keyed by ASIN.
        Dim offers As New GetLowestOfferListingsForASINResponse(UtilAzure.GetItemOffersBatch("4101010013", "", "Used"))

        Dim result As GetLowestOfferListingsForASINResult = offers.ResultDic("4101010013")
        ' Two offers are expected: this seller's listing just uploaded at 700, and the catalog's
        ' A2OTHER offer at 300 with 350 shipping.
        Assert.Equal(2, result.LowestOfferListings.Count)
        Assert.Equal(700, CInt(result.MyOfferList.Single().ListingPrice))
        Assert.Equal(350, result.ShippingPrice)
        Assert.Contains(result.OtherSellerList, Function(s) s.sellID = "A2OTHER" AndAlso s.Price = 300)
    End Sub

    <Fact>
    Public Sub OwnUsedMintOfferReadsAsLikeNew()
        ' The seller id differs from the one that listed SKU-OWN-1, so MyOfferList holds just this
        ' seller's offer, as Single requires.
        UtilSymeren.SellerID = "A5MINTSELLER"
        UtilSymeren.ExhibitUpload(New List(Of Goods) From {
            New Goods With {.SKU = "SKU-MINT-1", .ProductId = "9784101010014", .ProductIdType = 4, .CurrentPrice = 900, .Quantity = 1,
                            .Condition = 1, .OverSeaShip = 11, .Comment = "", .Yobi = ""}}, "EntryGoods.txt", False)

        Dim offers As New GetLowestOfferListingsForASINResponse(UtilAzure.GetItemOffersBatch("4101010013", "", "Used"))

        Dim mine As OtherSeller = offers.ResultDic("4101010013").MyOfferList.Single().OSeller
        ' The own offer listed with condition 1 is read back as 1 on the Amazon side and 3 on the
        ' Symeren side.
        Assert.Equal(1, mine.ConditionAmazon)
        Assert.Equal(3, mine.ConditionSymeren)
    End Sub
End Class
