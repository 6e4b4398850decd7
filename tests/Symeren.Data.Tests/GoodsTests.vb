Imports Symeren
Imports Symeren.DataBase

' Listing (通常出品, 疾風出品, data import) adds goods rows through Goods.addDB; order processing and price
' optimisation find them by SKU or id through dbGoods and write them back; 商品検索 deletes them.
Public Class GoodsTests

    ''' <summary>
    ''' Every test row shares the title, product id, dates and comment. Yobi holds a "Category:本"
    ''' entry ending in CRLF, which getYobi("Category") reads back as 本.
    ''' </summary>
    Private Shared Function NewGoods(sku As String, quantity As Integer, price As Integer) As Goods
        Dim g As New Goods()
        g.Title = "It's 本のタイトル"
        g.SKU = sku
        g.ProductId = "4901234567894"
        g.ExhibitDate = New Date(2024, 5, 6)
        g.PurchasePrice = 100
        g.CurrentPrice = price
        g.Quantity = quantity
        g.NotPriceChange = True
        g.Media = ""
        g.Yobi = "Category:本" & vbCrLf
        g.Comment = "帯あり"
        Return g
    End Function

    <Fact>
    Public Sub AddedGoodsIsFoundBySkuUpdatedAndDeleted()
        Using db As New ShippedDatabase()
            NewGoods("BK-0001", 1, 1200).addDB()

            ' With True the SKU look-up skips sold-out rows; the next test shows False taking the
            ' newest row instead.
            Dim found As Goods = dbGoods.getGoodsBySKU("BK-0001", True)
            Assert.True(found.GoodsID > 0)
            Assert.Equal("It's 本のタイトル", found.Title)
            Assert.Equal("4901234567894", found.ProductId)
            Assert.Equal(New Date(2024, 5, 6), found.ExhibitDate.Date)
            Assert.Equal(1200D, found.CurrentPrice)
            Assert.Equal(1, found.Quantity)
            Assert.True(found.NotPriceChange)
            Assert.Equal("本", found.getYobi("Category"))
            Assert.Equal("帯あり", found.Comment)

            found.CurrentPrice = 980
            found.NotPriceChange = False
            found.PriceUpDate = New Date(2024, 6, 1, 9, 15, 0)
            ' UpdateGoodsPriceChange writes the price, the no-change flag and the price update
            ' time. The row is then read back by id to compare all three.
            dbGoods.UpdateGoodsPriceChange(found)
            Dim changed As Goods = dbGoods.getGoodsByID(found.GoodsID)
            Assert.Equal(980D, changed.CurrentPrice)
            Assert.False(changed.NotPriceChange)
            Assert.Equal(New Date(2024, 6, 1, 9, 15, 0), changed.PriceUpDate)

            dbGoods.Delete(changed)
            ' After Delete a SKU look-up gives a Goods whose GoodsID is 0, not Nothing.
            Assert.Equal(0, dbGoods.getGoodsBySKU("BK-0001", False).GoodsID)
        End Using
    End Sub

    <Fact>
    Public Sub SearchForExhibitSkipsSoldOutRowsAndFullSearchTakesTheNewest()
        Using db As New ShippedDatabase()
            NewGoods("BK-0002", 1, 500).addDB()
            ' Two rows now share one SKU: quantity 1 at 500, then quantity 0 at 700. True skips
            ' the sold-out row and finds 500, while False takes the later-added 700.
            NewGoods("BK-0002", 0, 700).addDB()

            Assert.Equal(500D, dbGoods.getGoodsBySKU("BK-0002", True).CurrentPrice)
            Assert.Equal(700D, dbGoods.getGoodsBySKU("BK-0002", False).CurrentPrice)
            Assert.Equal(2, dbGoods.getGoodsListBySKU("BK-0002").Count)
            ' getExistSKUSetBySKU returns only the given SKUs that have rows: BK-0002, but not
            ' BK-9999.
            Assert.Equal(New HashSet(Of String) From {"BK-0002"},
                         dbGoods.getExistSKUSetBySKU(New List(Of String) From {"BK-0002", "BK-9999"}))
        End Using
    End Sub

    ''' <summary>
    ''' 価格最適化 of a used book at its first listing (price 0), called as frmPriceChgMWS calls it (no condition
    ''' setting), whose only other offer is 可: that offer leaves the pool, and the price follows it.
    ''' </summary>
    <Fact>
    Public Sub PriceChangeOfAFirstListedBookWithOnlyAnAcceptableOfferFollowsThatOffer()
        Using db As New ShippedDatabase()
            ' Environment settings and the shared ship-group field are set first, because the
            ' price change reads that shared state.
            dbEnvironment.Update()
            frmPriceChgMWS.MarketPlacePrimeShipGroup = ""
            ' A price of 0 marks the book as newly listed, and its condition is set to 2.
            Dim g As Goods = NewGoods("BK-0003", 1, 0)
            g.Condition = 2
            ' The single other offer is priced 6000, which is the price the result must follow.
            Dim offer As New OtherSeller(6000, 6, 4, "A2OTHER", "other", 500, "U"c, False, "", False) With {.sellID = "A2OTHER"}
            offer.SetShippingPrice("Book")
            Dim sellers As New GoodsOtherSeller(1, 0, 0, New List(Of OtherSeller) From {offer}, New GoodsOutline())
            ' GoodsInfo is assembled by hand from an empty outline, the one-offer seller list and
            ' the goods, marked Success and MWS.
            Dim gi As New GoodsInfo(New GoodsOutline(), sellers, New GoodsRegist(g), g) With {.status = "Success", .isMWS = True}

            Dim result As PriceChange.PriceComment = New PriceChange.PriceChange().PriceChange(gi, "", Nothing)

            Assert.Equal(6000, result.Price)
        End Using
    End Sub

    <Fact>
    Public Sub SellingFromStockReturnsTheSoldCopyJustAddedNotAnEarlierOne()
        Using db As New ShippedDatabase()
            NewGoods("BK-0003", 0, 600).addDB()
            ' Two rows share a SKU: a sold-out copy first, then 3 in stock. The in-stock row is
            ' the one a True look-up returns.
            NewGoods("BK-0003", 3, 600).addDB()
            Dim line As New OrderReportGoods("")
            line.Count = 1

            ' Selling one copy from the in-stock row returns the id of a new sold row. Being the
            ' newest, that row is what a False look-up returns, and the stock drops from 3 to 2.
            Dim soldId As Integer = dbGoods.getGoodsBySKU("BK-0003", True).addDBbySell(line)

            Assert.Equal(dbGoods.getGoodsBySKU("BK-0003", False).GoodsID, soldId)
            Assert.Equal(2, dbGoods.getGoodsBySKU("BK-0003", True).Quantity)
        End Using
    End Sub

End Class
