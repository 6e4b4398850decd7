Imports System.Reflection
Imports Newtonsoft.Json.Linq
Imports Symeren

''' <summary>
''' エクセルファイルからの更新 (frmExcelUpload) as a user runs it: テンプレート出力 to the desktop, the template
''' filled in and read back by Amazon・せど楽に反映, which sends the feed to the backend stand-in and writes goods.
''' </summary>
<Collection("jutyu")>
Public Class ExcelUploadTests

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
    End Sub

    ''' <summary>
    ''' テンプレート出力 to the desktop, the rows (fields split by |) appended as the window reads them
    ''' (tab-separated text, Shift_JIS), then Amazon・せど楽に反映; returns the messages shown.
    ''' </summary>
    Private Function UploadRows(ParamArray rows As String()) As List(Of String)
        ' The template as the build puts it beside the program.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExcelUpload_Template.xls"), Path.Combine(fx.WorkDir, "ExcelUpload_Template.xls"), True)
        Dim desktop As String = Path.Combine(fx.WorkDir, "Desktop")
        Directory.CreateDirectory(desktop)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)

        ' As frmMain's menu opens it.
        Dim form As New frmExcelUpload()
        form.Show()
        Application.DoEvents()
        Dim find = Function(name As String) form.Controls.Find(name, True).Single()
        JutyuFixture.Click(find("btnTemplateOut"))
        Dim template As String = Path.Combine(desktop, "ExcelUpload_Template.xls")
        File.AppendAllText(template, String.Join(vbCrLf, rows).Replace("|", vbTab) & vbCrLf, Encoding.GetEncoding("shift-jis"))
        find("txtAmazonFile").Text = template
        Dim shown As List(Of String) = JutyuFixture.Click(find("btnExec"))
        form.Dispose()
        Return shown
    End Function

    <Fact>
    Public Sub TheShippedTemplateFilledInAddsUpdatesAndDeletesOnAmazonAndInGoods()
        File.WriteAllText(Path.Combine(fx.DataDir, "market", "catalog.json"),
            "[{""Asin"":""4101010013"",""Title"":""こころ (新潮文庫)"",""Ean"":""9784101010014"",""ProductGroup"":""Book""}," &
            "{""Asin"":""B00TESTJAN"",""Title"":""テスト用品"",""Ean"":""4901234567894"",""ProductGroup"":""Home""}]", New UTF8Encoding(False))
        ' Two of the seller's listings, in goods and on Amazon (no other test's listings).
        File.Delete(fx.MarketFile("listings.json"))
        Dim listed As New List(Of Goods)
        For Each sku As String In {"EU-UPD", "EU-DEL"}
            listed.Add(New Goods With {.SKU = sku, .Title = "こころ", .ProductId = "4101010013", .ProductIdType = 1, .CurrentPrice = 800,
                                       .Quantity = 1, .Condition = 3, .OverSeaShip = 11, .ExhibitDate = Today, .Yobi = "", .Media = "", .NotPriceChange = (sku = "EU-UPD")})
            listed.Last().addDB()
        Next
        UtilSymeren.ExhibitUpload(listed, "EntryGoods.txt", False)
        ' Two new, one update, one delete.
        Dim shown As List(Of String) = UploadRows(
            "1||EU-NEW1|500|1200|3|帯付き|4101010013||11|する|1|1000|5000||||自己発送",
            "1||EU-NEW2||1500|11|||4901234567894|11|しない|2||||||自己発送",
            "0||EU-UPD||980|||4101010013||||||||||自己発送",
            "-1||EU-DEL|||||4101010013||||||||||自己発送")

        Assert.Contains("処理件数合計は 4 件です。", shown.First())
        Assert.Contains("ファイル取込処理は完了しました。", shown.Last())
        Dim stored = Function(sku As String) DataBase.dbGoods.getGoodsListBySKU(sku)
        Assert.Equal({"こころ (新潮文庫)", "1200", "500", "3"}, {stored("EU-NEW1").Single()}.SelectMany(Function(g) {g.Title, CStr(g.CurrentPrice), CStr(g.PurchasePrice), CStr(g.Condition)}).ToArray())
        Assert.Equal({"B00TESTJAN", "2", "True"}, {stored("EU-NEW2").Single()}.SelectMany(Function(g) {g.ProductId, CStr(g.Quantity), CStr(g.NotPriceChange)}).ToArray())
        ' The update's blank 価格最適化 keeps the stored しない.
        Assert.Equal({"980", "True"}, {stored("EU-UPD").Single()}.SelectMany(Function(g) {CStr(g.CurrentPrice), CStr(g.NotPriceChange)}).ToArray())
        Assert.Empty(stored("EU-DEL"))
        ' The seller's listings on Amazon (the backend stand-in) after the feed.
        Dim prices = JArray.Parse(File.ReadAllText(fx.MarketFile("listings.json"))).ToDictionary(Function(l) CStr(l("Sku")), Function(l) CInt(l("Price")))
        Assert.Equal({"EU-NEW1:1200", "EU-NEW2:1500", "EU-UPD:980"}, prices.OrderBy(Function(p) p.Key).Select(Function(p) p.Key & ":" & p.Value).ToArray())
    End Sub

    <Fact>
    Public Sub ADeleteMatchingNoneOfTheSkusSoldOutRowsIsRefusedAndNotSentToAmazon()
        File.WriteAllText(Path.Combine(fx.DataDir, "market", "catalog.json"),
            "[{""Asin"":""4101010013"",""Title"":""こころ (新潮文庫)"",""Ean"":""9784101010014"",""ProductGroup"":""Book""}]", New UTF8Encoding(False))
        ' The SKU is on Amazon; goods holds only two sold-out copies of it, and the file names another product.
        Dim listed As New Goods With {.SKU = "EU-DEL2", .Title = "こころ", .ProductId = "4101010013", .ProductIdType = 1, .CurrentPrice = 800,
                                      .Quantity = 1, .Condition = 3, .OverSeaShip = 11, .ExhibitDate = Today, .Yobi = "", .Media = ""}
        UtilSymeren.ExhibitUpload(New List(Of Goods) From {listed}, "EntryGoods.txt", False)
        For i As Integer = 1 To 2
            Dim sold As Goods = listed.clone(False)
            sold.Quantity = 0
            sold.addDB()
        Next
        Dim shown As List(Of String) = UploadRows("-1||EU-DEL2|||||B00TESTJAN||||||||||自己発送")

        Assert.Contains("整合性が取れませんでした", shown.Last())
        Assert.Contains(JArray.Parse(File.ReadAllText(fx.MarketFile("listings.json"))), Function(l) CStr(l("Sku")) = "EU-DEL2")
    End Sub

    <Fact>
    Public Sub SymerenOnlyUpdateChangesTheGivenFieldsAndKeepsTheBlankOnes()
        Dim listed As New Goods With {.SKU = "EU-SYM", .Title = "こころ", .ProductId = "4101010013", .ProductIdType = 1, .CurrentPrice = 800, .PurchasePrice = 100,
                                      .LowPrice = 500, .Quantity = 1, .Condition = 3, .OverSeaShip = 11, .ExhibitDate = Today, .Yobi = "", .Media = "", .NotPriceChange = True}
        listed.addDB()
        ' The せど楽に反映 file: its header line and one update row with only the purchase price given.
        Dim text As String = Path.Combine(fx.WorkDir, "symeren-update.txt")
        File.WriteAllText(text, ("追加／修正／削除／変換|SKU|仕入価格|価格最適化|下限価格|上限価格|送料|FBA／自己発送" & vbCrLf & "0|EU-SYM|300|||||自己発送" & vbCrLf).Replace("|", vbTab), Encoding.GetEncoding("shift-jis"))
        Dim form As New frmExcelUpload()
        form.Show()
        Application.DoEvents()
        form.Controls.Find("txtAmazonFile", True).Single().Text = text
        Dim shown As List(Of String) = JutyuFixture.Click(form.Controls.Find("btnExecSymeren", True).Single())
        form.Dispose()

        Assert.Contains("ファイル取込処理は完了しました。", shown.Last())
        Dim stored As Goods = DataBase.dbGoods.getGoodsListBySKU("EU-SYM").Single()
        Assert.Equal({"300", "500", "True"}, {CStr(stored.PurchasePrice), CStr(stored.LowPrice), CStr(stored.NotPriceChange)})
    End Sub
End Class
