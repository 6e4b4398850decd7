Imports System.Reflection
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports Symeren

''' <summary>
''' ツール → 月次レポート (frmMonthlyReport) as frmMain opens it: 月次レポート表示 on last month's goods rows,
''' then the window opened again.
''' </summary>
<Collection("jutyu")>
Public Class MonthlyReportTests

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
    End Sub

    ''' <summary>A goods row as the program stores it (Goods.addDB); a sale carries its count in Yobi.</summary>
    Private Shared Sub AddGoods(sku As String, media As String, listed As Date, sold As Date, price As Integer, count As Integer, purchase As Integer, quantity As Integer)
        Dim g As New Goods With {.SKU = sku, .Title = sku, .Media = media, .ExhibitDate = listed, .PurchaseDay = sold, .SalesPrice = price,
                                 .PurchasePrice = purchase, .Quantity = quantity, .Yobi = ""}
        g.addYobi("SalesCount", CStr(count))
        g.addDB()
    End Sub

    ''' <summary>As frmMain's 月次レポート menu: New frmMonthlyReport(Me), shown.</summary>
    Private Function Open() As frmMonthlyReport
        Dim form As New frmMonthlyReport(fx.MainForm)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    <Fact>
    Public Sub ShowMakesTheMonthsSumsFromTheGoodsRowsAndKeepsTheExpenses()
        Dim month As Date = New Date(Today.Year, Today.Month, 1).AddMonths(-1)
        ' A book sold by the seller (no category: book fee 80 from 2017/11, shipping 257) and an FBA sale of two.
        AddGoods("MR-BOOK", "", month, month.AddDays(2), 1000, 1, 100, 0)
        AddGoods("MR-FBA", "FBA", month.AddDays(1), month.AddDays(9), 2000, 2, 300, 1)
        ' Sold and listed this month: not in last month's report.
        AddGoods("MR-NOW", "", Today, Today, 5000, 1, 700, 0)

        Dim form As frmMonthlyReport = Open()
        JutyuFixture.Ctl(Of ComboBox)(form, "cmbMonth").SelectedItem = month.ToString("yyyy年MM月")
        ' Letters pasted after a number are taken out again, and the number stays.
        Dim kompo As TextBox = JutyuFixture.Ctl(Of TextBox)(form, "txtKompo")
        kompo.Text = "5"
        kompo.SelectionStart = 1
        kompo.SelectedText = "ab"
        Assert.Equal("5", kompo.Text)
        For Each box In {"txtKompo:50", "txtSouryou:150", "txtAMP:1000", "txtKeitai:", "txtKotu:", "txtTool:", "txtJinken:", "txtSonota:"}
            JutyuFixture.Ctl(Of TextBox)(form, box.Split(":"c)(0)).Text = box.Split(":"c)(1)
        Next
        JutyuFormTests.Raise(JutyuFixture.Ctl(Of Control)(form, "btnHyoji"), "OnClick", EventArgs.Empty)

        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is frmPreview AndAlso f.Visible)
        Dim report = CType(GetType(frmMonthlyReport).GetProperty("CellReport1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), JalvoRia.VBReport.CellReport)
        Dim saved As String = Path.Combine(fx.WorkDir, "monthly.xls")
        report.Document.Save(saved)
        Dim sheet As ISheet
        Using fs As New FileStream(saved, FileMode.Open, FileAccess.Read)
            sheet = New HSSFWorkbook(fs).GetSheetAt(0)
        End Using
        Dim cell = Function(address As String)
                       Dim r As New CellReference(address)
                       Dim c As ICell = sheet.GetRow(r.Row).GetCell(r.Col)
                       Return If(c.CellType = CellType.Numeric, c.NumericCellValue.ToString(), c.StringCellValue)
                   End Function

        ' Sales 1000 + 2000*2; profit CInt((1000+257)*0.85)-80 = 988 and (CInt(2000*0.85)-80)*2 = 3240;
        ' purchases 100*1 + 300*(1 in stock + 2 sold); per-item expenses 50+150 on the seller's own sale only.
        Assert.Equal({"5000", "4228", "3", "1000", "200", "3028"}, {"D39", "E39", "F39", "G39", "H39", "I39"}.Select(cell).ToArray())
        Assert.Equal({"988", "3240"}, {"E10", "E17"}.Select(cell).ToArray())
        ' Listed: 1 + 3 items for 100 + 900.
        Assert.Equal({"4", "1000"}, {"K39", "L39"}.Select(cell).ToArray())
        Assert.Equal({"\200", "\1,000", "\2,028"}, {"D44", "G48", "K42"}.Select(cell).ToArray())

        ' The expenses are stored in Parameters and come back when the window opens again, also after a new start.
        form.Close()
        Parameters.Init()
        form = Open()
        Assert.Equal({"50", "150", "1000", "0"}, {"txtKompo", "txtSouryou", "txtAMP", "txtKeitai"}.Select(Function(n) JutyuFixture.Ctl(Of TextBox)(form, n).Text).ToArray())
        JutyuFixture.CloseForms()
    End Sub
End Class
