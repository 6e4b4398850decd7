Imports Symeren

''' <summary>
''' 価格最適化 (frmPriceChgMWS) opened as frmMain's 価格最適化 menu opens it and started with its スタート button.
''' </summary>
<Collection("jutyu")>
Public Class PriceChgMWSTests
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
        ' No goods of another test: the run would take them.
        UtilSymeren.WriteDB("Delete * From goods")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        JutyuFixture.CloseForms()
    End Sub

    <Fact>
    Public Sub DivisionResetLeavesTheExcludedItemOut()
        ' An item in stock, excluded from optimisation (価最除), taken by an earlier 1000件分割 run.
        Dim g As New Goods With {.SKU = "PX-E1", .Title = "PX-E1", .Quantity = 1, .NotPriceChange = True, .Yobi = "division:1" & vbCrLf}
        g.addDB()
        Dim form As New frmPriceChgMWS(fx.MainForm)
        fx.MainForm.PriceChgFrm = form
        form.Show()
        Application.DoEvents()
        JutyuFixture.Ctl(Of CheckBox)(form, "chkFbaUpdate").Checked = False
        JutyuFixture.Ctl(Of CheckBox)(form, "chkkasaijo").Checked = True
        JutyuFixture.Ctl(Of CheckBox)(form, "chkDivision").Checked = True

        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, "btnStart"))

        ' No division:0 item was left, so all are set back to division:0; the excluded one is not taken, so it is not marked division:1 again.
        Assert.Contains("division:0", DataBase.dbGoods.getGoodsListBySKU("PX-E1").Single().Yobi)
    End Sub
End Class
