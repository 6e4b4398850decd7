Imports System.Reflection
Imports MailKit.Net.Smtp
Imports MimeKit
Imports Symeren

''' <summary>
''' 疾風出品 (frmSelvotroSyuppin) opened as frmMain's 疾風出品 button opens it once its licence flag has let it
''' through, with its buttons clicked as a user clicks them and each message box answered with its first
''' button (はい / OK): codes listed with 追加, changed, fetched from the backend stand-in and uploaded, and
''' codes read from the 疾風 checker's mails at the POP3 stand-in.
''' </summary>
<Collection("jutyu")>
Public Class SelvotroSyuppinTests
    Implements IClassFixture(Of MailServerFixture)
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture
    Private ReadOnly mail As MailServerFixture
    Private form As frmSelvotroSyuppin

    Public Sub New(fixture As JutyuFixture, mailServer As MailServerFixture)
        fx = fixture
        mail = mailServer
        ' A seller on SP-API, as 情報設定 leaves one that may open 疾風出品.
        UtilSymeren.SpApiOAuthFlag = True
        UtilSymeren.SpApiRefreshToken = "Atzr|test-refresh-token"
        Parameters.SelvotroSGIs = ""
        ' No listings of the seller's from another test: they would show as its own offers.
        File.Delete(fx.MarketFile("listings.json"))
        File.WriteAllText(Path.Combine(fx.DataDir, "market", "catalog.json"),
            "[{""Asin"":""4101010013"",""Title"":""こころ (新潮文庫)"",""Ean"":""9784101010014"",""Isbn"":""4101010013"",""SalesRank"":1200," &
            """Offers"":[{""SellerId"":""A2OTHER"",""Condition"":""Used"",""SubCondition"":""Good"",""Price"":300,""Shipping"":350}]}," &
            "{""Asin"":""4003101014"",""Title"":""坊っちゃん (岩波文庫)"",""Ean"":""9784003101018"",""Isbn"":""4003101014"",""SalesRank"":800," &
            """Offers"":[{""SellerId"":""A3OTHER"",""Condition"":""Used"",""SubCondition"":""VeryGood"",""Price"":480,""Shipping"":350}]}," &
            "{""Asin"":""B00TESTJAN"",""Title"":""テスト用品"",""Ean"":""4901234567894"",""ProductGroup"":""Home"",""SalesRank"":5000," &
            """Offers"":[{""SellerId"":""A4OTHER"",""Condition"":""New"",""SubCondition"":""New"",""Price"":1980,""Shipping"":0}]}]", New UTF8Encoding(False))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        JutyuFixture.CloseForms()
        UtilSymeren.SpApiOAuthFlag = False
        UtilSymeren.SpApiRefreshToken = ""
        UtilSymeren.SyuppinLimitList.Clear()
    End Sub

    ''' <summary>As frmMain.btnQuatetiaSyuppin_Click: New frmSelvotroSyuppin(Me), self-shipping, remembered, shown.</summary>
    Private Sub Open()
        form = New frmSelvotroSyuppin(fx.MainForm)
        fx.MainForm.SelvotroSyuppinFrm = form
        form.isFBA = False
        form.Show()
        Application.DoEvents()
    End Sub

    Private Function Click(name As String, Optional onWindow As Action(Of Form) = Nothing) As List(Of String)
        Return JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, name), onWindow)
    End Function

    Private Function Grid() As DataGridView
        Return JutyuFixture.Ctl(Of DataGridView)(form, "dgvInputData")
    End Function

    ''' <summary>The listed rows (the empty last row left out): the named column of each.</summary>
    Private Function Column(name As String) As String()
        Return Grid().Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
    End Function

    ''' <summary>A row clicked with the mouse: it becomes the current and only selected row.</summary>
    Private Sub SelectRow(index As Integer)
        Grid().CurrentCell = Grid().Rows(index).Cells(0)
        Application.DoEvents()
    End Sub

    Private Sub Add(code As String)
        JutyuFixture.Ctl(Of TextBox)(form, "txtInput").Text = code
        Assert.Empty(Click("btnTuika"))
    End Sub

    <Fact>
    Public Sub CodesAddedFetchedAndUploaded()
        Dim desktop As String = Path.Combine(fx.WorkDir, "Desktop")
        Directory.CreateDirectory(desktop)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)
        Parameters.isQuatetiaCsv = True
        Open()

        ' A code listed and deleted again, then a JAN with hyphens, an ISBN-10 and a JAN to be deleted, this one after a
        ' click on the empty last row (the row the window asks for), which lists no item of its own.
        Add("4901234567894")
        SelectRow(0)
        Assert.Contains("削除しますか", Click("btnSakujo").Single())
        Assert.Empty(Column("入力"))
        Add("978-4-10-101001-4")
        Add("4003101014")
        SelectRow(Grid().NewRowIndex)
        Add("4901234567894")

        ' 修正・保存 and 削除 on the row selected; after 修正 the empty last row takes the next code (an ASIN).
        SelectRow(1)
        Assert.Equal("4003101014", JutyuFixture.Ctl(Of TextBox)(form, "txtInput").Text)
        JutyuFixture.Ctl(Of TextBox)(form, "txtKakaku").Text = "1500"
        Assert.Contains("修正しますか", Click("btnHozon").Single())
        Add("b00testjan")
        SelectRow(2)
        Assert.Contains("削除しますか", Click("btnSakujo").Single())
        Assert.Equal({"9784101010014", "4003101014", "B00TESTJAN"}, Column("入力"))
        Assert.Equal({"", "1500", ""}, Column("価格"))
        Assert.Equal(3, Column("SKU").Distinct().Count())

        ' データ取得: each row's product and its competitors' prices from the stand-in; the price set by hand stays.
        Assert.Contains("データ取得完了", Click("btnDataGet").Last())
        Assert.Equal({"4101010013", "4003101014", "B00TESTJAN"}, Column("ASIN"))
        Assert.Equal({"300+350", "480+350", "1980+0"}, Column("他１価格"))
        Assert.Equal("1500", Column("価格")(1))
        Assert.All(Column("価格"), Sub(p) Assert.True(CInt(p) > 0))

        ' Closed with the rows kept, and opened again with them.
        Dim skus As String() = Column("SKU")
        Dim prices As String() = Column("価格")
        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, "btnClose"))
        Assert.Contains("4003101014", Parameters.SelvotroSGIs)
        Open()
        Assert.Equal(skus, Column("SKU"))
        ' A code listed and deleted again before the upload: the list can still be emptied.
        Add("4901234567894")
        SelectRow(3)
        Assert.Contains("削除しますか", Click("btnSakujo").Single())

        ' The block list (frmMain's SyuppinLimitList) stops the upload; without it the rows go up.
        UtilSymeren.SyuppinLimitList.Add("4003101014")
        Assert.Contains("出品禁止ASIN", Click("btnUpload").Single())
        Assert.Equal(3, Column("SKU").Length)
        UtilSymeren.SyuppinLimitList.Clear()
        Dim shown As List(Of String) = Click("btnUpload")
        Assert.Contains("3件アップロードします", shown.First())
        Assert.Contains("3件のデータを、アマゾンへアップロードしました", shown.Last())
        Assert.Empty(Column("SKU"))
        ' 新規 (the block list left its row selected), then 追加 lists the next code.
        Assert.Empty(Click("btnTuika"))
        Add("4003101014")
        Assert.Equal({"4003101014"}, Column("入力"))
        Assert.Equal(2, Grid().Rows.Count)

        Dim listings As String = File.ReadAllText(fx.MarketFile("listings.json"))
        Dim exported As String() = File.ReadAllLines(Directory.GetFiles(desktop, "QuatetiaEntry_*.xls").Single(), Encoding.GetEncoding(932))
        For i As Integer = 0 To 2
            Dim stored As Goods = DataBase.dbGoods.getGoodsListBySKU(skus(i)).Single()
            Assert.Equal(CInt(prices(i)), CInt(stored.CurrentPrice))
            Assert.Contains("""" & skus(i) & """", listings)
            Assert.Contains(exported, Function(l) l.Split(vbTab)(1) = skus(i))
        Next
    End Sub

    <Fact>
    Public Sub PriceOptimisationKeptWhenTheRowsAreOpenedAgain()
        Open()
        Add("4003101014")
        Add("9784101010014")
        ' 価格最適化 set with 修正・保存: しない on the first row, する on the second.
        SelectRow(0)
        JutyuFixture.Ctl(Of ComboBox)(form, "cmbSaitekika").SelectedIndex = 1
        Assert.Contains("修正しますか", Click("btnHozon").Single())
        SelectRow(1)
        JutyuFixture.Ctl(Of ComboBox)(form, "cmbSaitekika").SelectedIndex = 0
        Assert.Contains("修正しますか", Click("btnHozon").Single())
        Assert.Equal({"しない", "する"}, Column("最適化"))
        Assert.Contains("データ取得完了", Click("btnDataGet").Last())
        Dim skus As String() = Column("SKU")

        ' Closed with the rows kept, opened again, uploaded.
        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, "btnClose"))
        Open()
        Assert.Contains("2件アップロードします", Click("btnUpload").First())
        Assert.True(DataBase.dbGoods.getGoodsListBySKU(skus(0)).Single().NotPriceChange)
        Assert.False(DataBase.dbGoods.getGoodsListBySKU(skus(1)).Single().NotPriceChange)
    End Sub

    <Fact>
    Public Sub CommentWithAnApostropheUploadedAsTyped()
        Parameters.isQuatetiaCsv = False
        Open()
        JutyuFixture.Ctl(Of TabControl)(form, "tabComment").SelectedTab.Controls(0).Text = "It's clean"
        Add("4003101014")
        Assert.Contains("データ取得完了", Click("btnDataGet").Last())
        Dim sku As String = Column("SKU").Single()
        Assert.Contains("アップロードが完了しました", Click("btnUpload").Last())

        ' The listing and the stored goods row both keep the comment as typed.
        Assert.Contains("""It's clean""", File.ReadAllText(fx.MarketFile("listings.json")))
        Assert.Equal("It's clean", DataBase.dbGoods.getGoodsListBySKU(sku).Single().Comment)
    End Sub

    ''' <summary>
    ''' アップロード確認 of its ツール menu opens the upload status window, which fetches the statuses under the
    ''' running-job table of frmMain, as the window that frmMain opens does; closed, the menu opens it again.
    ''' </summary>
    <Fact>
    Public Sub UploadStatusOpenedFromItsMenuFetchesTheStatuses()
        ' As frmMain's constructor sets it.
        GetType(frmMain).GetField("THREAD_CMD_UPLOADSTATUS", BindingFlags.Instance Or BindingFlags.Public).SetValue(fx.MainForm, "UpLoadStatus")
        Parameters.isSPAPI = True
        Try
            Open()
            Dim tool As ToolStripMenuItem = CType(JutyuFixture.Ctl(Of MenuStrip)(form, "QuatetiaMenuStrip").Items("ツールToolStripMenuItem"), ToolStripMenuItem)
            For i As Integer = 1 To 2
                Assert.Empty(JutyuFixture.Click(tool.DropDownItems("アップロード確認ToolStripMenuItem")))
                Dim deadline As Date = Now.AddSeconds(60)
                Dim fetched As Integer = -1
                Do Until (fx.MainForm.processingDic.TryGetValue("UpLoadStatus", fetched) AndAlso fetched = 0) OrElse Now > deadline
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Loop
                Assert.Equal(0, fetched)
                Dim status As frmMWSUploadStatus = Application.OpenForms.OfType(Of frmMWSUploadStatus)().Single()
                Assert.True(status.Visible)
                JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(status, "btnClose"))
                Assert.Empty(Application.OpenForms.OfType(Of frmMWSUploadStatus)())
                ' The next fetch is told from this one's end.
                fx.MainForm.processingDic.TryUpdate("UpLoadStatus", -1, 0)
            Next
        Finally
            Parameters.isSPAPI = False
        End Try
    End Sub

    ''' <summary>A mail of the 疾風 checker: per item a 購入 line with its condition, a rank line with its category and the code.</summary>
    Private Sub SendCheckerMail(ParamArray items As String())
        Dim message As New MimeMessage()
        message.From.Add(MailboxAddress.Parse("checker@example.jp"))
        message.To.Add(MailboxAddress.Parse("quatetia@example.jp"))
        message.Subject = "せど楽チェッカー　検索結果"
        message.Body = New TextPart("plain") With {.Text = String.Join(vbCrLf, items)}
        Using smtp As New SmtpClient()
            smtp.Connect("127.0.0.1", mail.SmtpPort, MailKit.Security.SecureSocketOptions.None)
            smtp.Send(message)
            smtp.Disconnect(True)
        End Using
        ' The mailbox is read after the last mail's date: the next one comes a second later.
        Threading.Thread.Sleep(1100)
    End Sub

    <Fact>
    Public Sub CodesReadFromTheCheckersMails()
        SendCheckerMail("購入:良い", "ランキング:1200位(本)", "入力：9784101010014", "購入:新品", "ランキング:80位(ＣＤ)", "ASIN:B00TESTJAN")
        Open()

        ' 詳細設定: the mailbox saved, then tested.
        Dim tested As New List(Of String)
        Click("btnSyousaiSettei",
              Sub(settei)
                  JutyuFixture.Ctl(Of TextBox)(settei, "txtMailAddress").Text = "quatetia@example.jp"
                  JutyuFixture.Ctl(Of TextBox)(settei, "txtMailPassword").Text = "secret"
                  JutyuFixture.Ctl(Of TextBox)(settei, "txtPopServer").Text = "127.0.0.1"
                  JutyuFixture.Ctl(Of TextBox)(settei, "txtPopPort").Text = CStr(mail.Pop3Port)
                  tested.AddRange(JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(settei, "btnMailHozon")))
                  tested.AddRange(JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(settei, "btnMailTest")))
                  JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(settei, "btnClose"))
              End Sub)
        Assert.Equal(3, tested.Count)
        Assert.Contains("保存されました", tested(0))
        Assert.Contains("成功しました", tested(2))
        Assert.Equal({"quatetia@example.jp", "127.0.0.1", CStr(mail.Pop3Port)}, {Parameters.QuatetiaMailAddress, Parameters.QuatetiaPopServer, CStr(Parameters.QuatetiaPopPort)})

        ' メール受信取得 reads the mails not read yet, each item under its tab (category・condition).
        JutyuFixture.Ctl(Of ComboBox)(form, "cmbGene").SelectedItem = "本"
        Assert.Contains("終了しました", Click("BtnMailR").Last())
        Assert.Equal({"9784101010014", "B00TESTJAN"}, Column("入力"))
        Assert.Equal({"本", "ＣＤ"}, Column("ｶﾃｺﾞﾘｰ"))
        Assert.Equal({"Ｕ良", "新品"}, Column("せど楽ｺﾝﾃﾞｨｼｮﾝ"))
        SendCheckerMail("購入:可", "ランクなし", "ASIN:4003101014")
        Click("BtnMailR")
        Assert.Equal({"9784101010014", "B00TESTJAN", "4003101014"}, Column("入力"))
        Assert.Equal("Ｕ可", Column("せど楽ｺﾝﾃﾞｨｼｮﾝ")(2))

        ' 全受信取得 reads every mail again.
        JutyuFixture.Ctl(Of CheckBox)(form, "chkMailAll").Checked = True
        Assert.Contains("終了しました", Click("BtnMailAllR").Last())
        Assert.Equal({"9784101010014", "B00TESTJAN", "4003101014", "9784101010014", "B00TESTJAN", "4003101014"}, Column("入力"))
    End Sub
End Class
