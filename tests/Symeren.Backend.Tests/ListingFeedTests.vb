Imports System.Reflection
Imports Symeren

''' <summary>
''' Behind the licence check: the program's settings as Parameters.Init leaves them (seller, token, API choice),
''' then the listing jobs as the program runs them — 一括出品 (UtilSymeren.ExhibitUpload → UtilAzure upload),
''' 価格最適化のアップロード (UtilSymeren.ExhibitPriceChange), データ取り込み (UtilAzure report request, poll,
''' download; rows read by the program's SyosaiReport) and the upload check (frmMain.setUploadError's reading).
''' </summary>
<Collection("backend")>
Public Class ListingFeedTests

    ''' <summary>
    ''' The fixture is kept so a test that moves the current directory can put it back on the
    ''' fixture's work folder.
    ''' </summary>
    Private ReadOnly fx As BackendFixture

    ''' <summary>
    ''' xUnit makes a new instance for each test, so the program's working folder is set to the
    ''' fixture's folder before every test.
    ''' </summary>
    Public Sub New(fixture As BackendFixture)
        fx = fixture
        UtilSymeren.SymerenFolder = fixture.WorkDir
    End Sub

    ''' <summary>
    ''' The sign-in values are shared fields of UtilSymeren, so each test sets all four. With spApi
    ''' False the refresh token becomes an empty string, so an MWS test does not keep an SP-API
    ''' token that an earlier test set.
    ''' </summary>
    Private Shared Sub SignIn(sellerId As String, spApi As Boolean)
        UtilSymeren.SellerID = sellerId
        UtilSymeren.MWSAuthToken = "amzn.mws.test-token"
        UtilSymeren.SpApiOAuthFlag = spApi
        UtilSymeren.SpApiRefreshToken = If(spApi, "Atzr|test-refresh-token", "")
    End Sub

    ''' <summary>
    ''' Only SKU, product id, price, quantity and condition vary between tests. The comment and the
    ''' other fields are fixed, so the report check can compare them.
    ''' </summary>
    Private Shared Function Item(sku As String, productId As String, price As Integer, quantity As Integer, condition As Integer) As Goods
        Return New Goods With {.SKU = sku, .ProductId = productId, .ProductIdType = 4, .CurrentPrice = price, .Quantity = quantity,
                               .Condition = condition, .OverSeaShip = 11, .Comment = "帯付き 美品", .Yobi = "", .HighPrice = 0}
    End Function

    ''' <summary>The merchant listings report as frmFBADataConvert.DataGet reads it: Shift_JIS, header names to htSSR, rows to SyosaiReport.</summary>
    Private Shared Function MerchantListings() As Dictionary(Of String, Object)
        ' The report is requested for every listing from 2000 up to midnight today. The status
        ' comes back comma-separated, and its second field is taken as the report id, which must
        ' be numeric.
        Dim status As String = UtilAzure.ExcuteGetReportStatusIdMwsApi("_GET_MERCHANT_LISTINGS_DATA_", #1/1/2000#, CDate(Today.ToShortDateString))
        Dim reportId As String = status.Split(","c)(1)
        Assert.True(IsNumeric(reportId), "report status: " & status)
        Dim text As String
        ' The report is fetched over the API the sign-in chose, SP-API or MWS, and decoded as
        ' Shift_JIS, as the program reads it.
        Using s As Stream = If(UtilSymeren.SpApiOAuthFlag, UtilAzure.ExcuteSpApiGetReport(reportId), UtilAzure.ExcuteGetReportMwsApi(reportId))
            text = New StreamReader(s, Encoding.GetEncoding("shift-jis")).ReadToEnd()
        End Using
        ' Splitting on both CRLF and LF and dropping empty entries removes blank lines and any
        ' trailing newline. Every line after the header is then a data row.
        Dim lines As String() = text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' Each Japanese report header maps to the key htSSR uses. The loop below fails the test on
        ' any header missing from this map.
        Dim keys As New Dictionary(Of String, String) From {
            {"商品名", "item-name"}, {"出品ID", "listing-id"}, {"出品者SKU", "seller-sku"}, {"価格", "price"}, {"数量", "quantity"},
            {"出品日", "open-date"}, {"商品IDタイプ", "product-id-type"}, {"コンディション説明", "item-note"}, {"コンディション", "item-condition"},
            {"国外へ配送可", "will-ship-internationally"}, {"迅速な配送", "expedited-shipping"}, {"商品ID", "product-id"}, {"在庫数", "pending-quantity"},
            {"フルフィルメント・チャンネル", "fulfillment-channel"}, {"使用しない支払い方法", "optional-payment-type-exclusion"},
            {"merchant-shipping-group", "merchant-shipping-group"}}
        ' htSSR is shared program state, so positions left from an earlier report are cleared
        ' first.
        frmFBADataConvert.htSSR.Clear()
        ' Each header's position becomes its column index; for example, a header "商品名 TAB 出品者SKU"
        ' stores item-name as 0 and seller-sku as 1.
        Dim head As String() = lines(0).Trim().Split(ControlChars.Tab)
        For i As Integer = 0 To head.Length - 1
            Assert.True(keys.ContainsKey(head(i)), "header the program cannot read: " & head(i))
            frmFBADataConvert.htSSR.Add(keys(head(i)), i)
        Next
        ' SyosaiReport is found by name and built through reflection. Its constructor may be
        ' non-public, and it takes the row's tab-split fields.
        Dim syosai As Type = GetType(frmFBADataConvert).Assembly.GetType("Symeren.SyosaiReport")
        Dim rows As New Dictionary(Of String, Object)
        For Each line As String In lines.Skip(1)
            Dim row As Object = Activator.CreateInstance(syosai, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, {line.Split(ControlChars.Tab)}, Nothing)
            ' Rows are keyed by their SKU field, so a later row with the same SKU replaces an
            ' earlier one.
            rows(CStr(Field(row, "SKU"))) = row
        Next
        Return rows
    End Function

    ''' <summary>
    ''' GetField without binding flags finds public instance fields only.
    ''' </summary>
    Private Shared Function Field(row As Object, name As String) As Object
        Return row.GetType().GetField(name).GetValue(row)
    End Function

    <Fact>
    Public Sub ListingFeedUploadedThroughUtilAzureComesBackInMerchantListingsReport()
        SignIn("A1MWSSELLER", False)

        ' The upload goes over MWS, since SignIn passed False, and lists one item with quantity 2
        ' and condition 3.
        UtilSymeren.ExhibitUpload(New List(Of Goods) From {Item("SKU-KOKORO-1", "9784101010014", 980, 2, 3)}, "EntryGoods.txt", False)

        Dim rows = MerchantListings()
        Dim row As Object = rows("SKU-KOKORO-1")
        Assert.Equal(0, CInt(Field(row, "Status")))
        Assert.Equal("こころ (新潮文庫)", CStr(Field(row, "SyohinMei")))
        Assert.Equal(980D, CDec(Field(row, "Kakaku")))
        Assert.Equal("2", CStr(Field(row, "Suryo")))
        Assert.Equal(3, CInt(Field(row, "Condition")))
        Assert.Equal("帯付き 美品", CStr(Field(row, "Comment")))
        Assert.Equal("DEFAULT", CStr(Field(row, "FullfilmentChannel")))
        ' Only the day of the listing date is compared, since the time of the upload varies.
        Assert.Equal(Today, CDate(Field(row, "Syuppinbi")).Date)
    End Sub

    <Fact>
    Public Sub SpApiListingAndPriceFeedsChangeTheListingInTheReport()
        SignIn("A2SPAPISELLER", True)

        UtilSymeren.ExhibitUpload(New List(Of Goods) From {Item("SKU-KOKORO-2", "9784101010014", 980, 1, 11)}, "EntryGoods.txt", False)
        ' The same SKU is sent again at 870. The report must show the new price while the
        ' condition stays 11.
        UtilSymeren.ExhibitPriceChange(Nothing, New List(Of Goods) From {Item("SKU-KOKORO-2", "9784101010014", 870, 1, 11)}, "PriceChange.txt")

        Dim row As Object = MerchantListings()("SKU-KOKORO-2")
        Assert.Equal(870D, CDec(Field(row, "Kakaku")))
        Assert.Equal(11, CInt(Field(row, "Condition")))
    End Sub

    <Fact>
    Public Sub PriceFeedWrittenWhileAnotherFolderIsCurrentIsTheOneUploaded()
        SignIn("A6PRICESELLER", True)
        UtilSymeren.ExhibitUpload(New List(Of Goods) From {Item("SKU-KOKORO-3", "9784101010014", 980, 1, 11)}, "EntryGoods.txt", False)
        Dim other As String = Path.Combine(fx.WorkDir, "other")
        Directory.CreateDirectory(other)
        ' The price feed is written while another folder is current. Finally restores the work
        ' folder even if the call throws, because later tests rely on it.
        Environment.CurrentDirectory = other
        Try
            UtilSymeren.ExhibitPriceChange(Nothing, New List(Of Goods) From {Item("SKU-KOKORO-3", "9784101010014", 860, 1, 11)}, "PriceChange.txt")
        Finally
            Environment.CurrentDirectory = fx.WorkDir
        End Try

        ' Seeing 860 rather than the uploaded 980 shows that the price-change feed was the one
        ' uploaded.
        Assert.Equal(860D, CDec(Field(MerchantListings()("SKU-KOKORO-3"), "Kakaku")))
    End Sub

    <Fact>
    Public Sub RejectedRowShowsAsUploadErrorAndStaysOutOfTheReport()
        SignIn("A3ERRORSELLER", False)

        ' SKU-OK's product id is the Ean of a catalog item; SKU-UNKNOWN's product id matches no
        ' catalog entry.
        UtilSymeren.ExhibitUpload(New List(Of Goods) From {Item("SKU-OK", "4901234567894", 1500, 1, 11),
                                                           Item("SKU-UNKNOWN", "4909999999999", 1500, 1, 11)}, "EntryGoods.txt", False)

        ' frmMain.setUploadError: the newest upload first, "date TAB id TAB status"; a finished one's result
        ' split on LF and TAB has processed at 4 and successful at 8, and a difference marks an error.
        Dim uploadStatus As String() = UtilAzure.ExcuteGetUploadStatusesMwsApi().Split(vbLf)
        ' Field 1 of the newest line is the upload id and field 2 its status; 終了 must be reached
        ' before the result is read.
        Dim result As String() = uploadStatus(0).Split(vbTab)
        Assert.Equal("終了", result(2))
        ' Splitting on both LF and TAB flattens the result into one array. Here 2 processed
        ' against 1 successful means one row was rejected.
        Dim status As String() = UtilAzure.ExcuteGetUploadResultMwsApi(result(1)).Split(CChar(vbLf), CChar(vbTab))
        Assert.Equal("2", status(4))
        Assert.Equal("1", status(8))

        Dim rows = MerchantListings()
        Assert.True(rows.ContainsKey("SKU-OK"))
        ' Only the row whose code is in the catalog reaches the merchant listings report.
        Assert.False(rows.ContainsKey("SKU-UNKNOWN"))
    End Sub
End Class
