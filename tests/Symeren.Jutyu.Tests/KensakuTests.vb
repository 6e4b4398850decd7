Imports Symeren

''' <summary>
''' 商品検索 (frmKensaku) as frmMain's 商品検索 button opens it: an item found by its SKU, then 金額履歴表示 on the
''' price log that 価格最適化's upload left in PriceChange_Log.
''' </summary>
<Collection("jutyu")>
Public Class KensakuTests
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
    End Sub

    ''' <summary>金額履歴表示 moves the current folder to the program's; the other tests work in the fixture's.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        JutyuFixture.CloseForms()
        Environment.CurrentDirectory = fx.WorkDir
    End Sub

    <Fact>
    Public Sub PriceHistoryShowsTheItemsOwnPrice()
        ' One upload of two items, written and backed up as frmPriceChgMWS does.
        UtilSymeren.ExhibitPriceChange(fx.MainForm, New List(Of Goods) From {New Goods With {.SKU = "KS-A1", .CurrentPrice = 1293}, New Goods With {.SKU = "KS-B2", .CurrentPrice = 777}}, "PriceChange.txt")
        UtilSymeren.FileBackup("PriceChange.txt", "", False, "PriceChange_Log")
        For Each sku As String In {"KS-A1", "KS-B2"}
            Dim g As New Goods With {.SKU = sku, .Title = sku, .Yobi = ""}
            g.addDB()
        Next
        ' As frmMain.btnStockManage_Click: New frmKensaku(Me), remembered, shown.
        Dim form As New frmKensaku(fx.MainForm)
        fx.MainForm.KensakuFrm = form
        form.Show()
        Application.DoEvents()
        Dim ctl = Function(name As String) JutyuFixture.Ctl(Of Control)(form, name)

        For Each item As String() In {({"KS-A1", "1293"}), ({"KS-B2", "777"})}
            CType(ctl("rdoSKU"), RadioButton).Checked = True
            ctl("txtSKU").Text = item(0)
            JutyuFixture.Click(ctl("btnSearch"))
            JutyuFixture.Click(ctl("btnPriceHistory"))
            Dim shown As String() = ctl("txtPriceHistory").Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.EndsWith("価格:" & item(1), shown.Single())
            ' A second click hides the history.
            JutyuFixture.Click(ctl("btnPriceHistory"))
        Next
    End Sub
End Class
