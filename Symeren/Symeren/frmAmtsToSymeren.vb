' Upgrades a chosen database file into a copy named SymerenDataBase.mdb on the desktop, then
' merges three kinds of exported text files into that copy. The upgrade button comes first: it
' copies the file, adds price, quantity and memo columns, and sets a stock quantity on each goods
' row. Each import button points the shared myConnection at the same desktop copy and parses its
' file into a dictionary keyed by SKU. It then updates or inserts goods rows through dbGoods and
' WriteDB. The browse buttons only fill the path boxes that the run buttons read. Because of
' Option Compare Text, = comparisons on strings here ignore case.
Option Compare Text
Imports Symeren.DataBase
Namespace Symeren
Public Class frmAmtsToSymeren
    Dim AMTSDatabase As String
    ''' <summary>
    ''' Suggests Amazon.mdb on the desktop; the chosen path only goes into txtAMTSFile for
    ''' btnExec_Click to read.
    ''' </summary>
    Private Sub btnSelFile_Click(sender As Object, e As EventArgs) Handles btnSelFile.Click
        Dim dlg As New OpenFileDialog
        dlg.RestoreDirectory = True
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        dlg.FileName = "Amazon.mdb"
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtAMTSFile.Text = dlg.FileName
        End If
    End Sub
    ''' <summary>
    ''' The trimmed path must name an existing file; otherwise a not-found message is shown and
    ''' nothing is copied or changed.
    ''' </summary>
    Private Sub btnExec_Click(sender As Object, e As EventArgs) Handles btnExec.Click
        If My.Computer.FileSystem.FileExists(txtAMTSFile.Text.Trim) = False Then
            MsgBox(txtAMTSFile.Text.Trim & "がみつかりません。")
            Exit Sub
        End If
        Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\SymerenDataBase.mdb"
        ' The upgrade works on a copy placed on the desktop as SymerenDataBase.mdb, replacing any
        ' file of that name there. The selected source file is only read. The three import buttons
        ' below all open this same desktop path, so they expect the file this step creates.
        System.IO.File.Copy(txtAMTSFile.Text.Trim, destFile, True)
        Dim ProcessCount As Integer
        Dim SKUList As List(Of Integer)
        Dim ds As DataSet
        Try
            ' The connection is closed before its connection string is replaced, since an ADO.NET
            ' connection's string cannot be changed while it is open.
            If myConnection.State = ConnectionState.Open Then
                myConnection.Close()
            End If
            myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + destFile
            ' The columns are added before the update loop below, which writes Quantity, LowPrice
            ' and HighPrice on goods rows.
            WriteDB("ALTER TABLE goods ADD COLUMN Quantity LONG")
            WriteDB("ALTER TABLE goods ADD COLUMN LowPrice LONG")
            WriteDB("ALTER TABLE goods ADD COLUMN HighPrice LONG")
            WriteDB("ALTER TABLE goods ADD COLUMN Media TEXT(10)")
            WriteDB("ALTER TABLE goods ADD COLUMN Yobi MEMO")
            WriteDB("ALTER TABLE GoodsInfo ADD COLUMN LowPrice LONG")
            WriteDB("ALTER TABLE GoodsInfo ADD COLUMN HighPrice LONG")
            WriteDB("ALTER TABLE GoodsInfo ADD COLUMN Media TEXT(10)")
            WriteDB("ALTER TABLE GoodsInfo ADD COLUMN Yobi MEMO")
            WriteDB("ALTER TABLE OrderByReport ALTER COLUMN ShippmentCompany TEXT(50)")
            WriteDB("ALTER TABLE TempSKU ADD COLUMN Hash LONG")
            ' All IDs are collected before the loop, so the loop can reuse ds for each stock query
            ' without losing the list.
            SKUList = New List(Of Integer)
            ds = ReadDB("SELECT GoodsId FROM goods", "goods") 'データーテーブルを返す。
            If IsNothing(ds) = False Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    SKUList.Add(dr(0))
                Next
            End If
            For Each SKU In SKUList
                Dim g As Goods = dbGoods.getGoodsByID(SKU)
                Dim iStock As Integer
                ' An item with a SalesPrice above zero gets Quantity 0 without a stock query, so
                ' SalesPrice 1200 gives 0. Otherwise it gets 1 when ReadDB returns a data set for
                ' that GoodsId's stock rows, and 0 when ReadDB returns Nothing.
                If g.SalesPrice > 0 Then
                    iStock = 0
                Else
                    ds = ReadDB("SELECT * FROM stock Where GoodsId = " & g.GoodsID, "stock")
                    If IsNothing(ds) = False Then
                        iStock = 1
                    Else
                        iStock = 0
                    End If
                End If
                ' Both price limits start at 0 for each converted item.
                WriteDB("Update goods Set Quantity = " & iStock & _
                        ",LowPrice = " & 0 & _
                        ",HighPrice = " & 0 & " Where GoodsId = " & g.GoodsID)
                ProcessCount = ProcessCount + 1
                ' Shows progress such as 3/120. DoEvents lets the box repaint mid-loop, and it
                ' also lets other button clicks run before the loop ends.
                txtCount.Text = ProcessCount & "/" & SKUList.Count
                Application.DoEvents()
            Next
            MsgBox("データベース変換が完了しました。")

        Catch ex As Exception
            ' The full exception text is shown to the user and also passed to ErrorLog.
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            ' The connection is closed even after a failure, so the next handler finds it closed.
            myConnection.Close()
        End Try
    End Sub
    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only records the path; the file is read when btnExe6Plan is clicked.
    ''' </summary>
    Private Sub btnSansyo6Plan_Click(sender As Object, e As EventArgs) Handles btnSansyo6Plan.Click
        Dim dlg As New OpenFileDialog
        dlg.RestoreDirectory = True
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txt6PlanFile.Text = dlg.FileName
        End If
    End Sub

    ''' <summary>
    ''' Sets PurchasePrice from Siirene on each goods row whose SKU matches a row in the
    ''' tab-separated file. SKUs with no goods row are skipped.
    ''' </summary>
    Private Sub btnExe6Plan_Click(sender As Object, e As EventArgs) Handles btnExe6Plan.Click
        Try
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\SymerenDataBase.mdb"
            If myConnection.State = ConnectionState.Open Then
                myConnection.Close()
            End If
            myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + destFile
            Dim RecordCount As Integer
            Dim ProcessCount As Integer
            txtCount6Plan.Text = ""
            ' The file is read in the system's default ANSI code page and split on line feeds. The
            ' loop starts at 1, so piece 0, the header row, is never parsed.
            Dim lines As String() = My.Computer.FileSystem.ReadAllText(txt6PlanFile.Text, System.Text.Encoding.Default).Split(vbLf)
            Dim SixPlanList As New Generic.Dictionary(Of String, SixPlan)
            Dim duplicate As New Generic.List(Of String)
            Dim duplicateReport As New Generic.List(Of String)
            Dim errorList As New Generic.List(Of SixPlan)
            For i As Integer = 1 To lines.Length - 1
                Dim line As String = lines(i)
                If line.Trim = "" Then
                    Continue For
                End If
                Dim word As String() = line.Split(vbTab)
                ' A row needs at least 13 tab-separated fields, so a row with 12 fields (11 tabs)
                ' is dropped without being counted.
                If word.Length <= 12 Then
                    Continue For
                End If
                Dim planItem As New SixPlan(word)
                RecordCount = RecordCount + 1
                If planItem.SKU = "" Then
                    errorList.Add(planItem)
                End If
                ' The dictionary compares keys exactly, so SKUs that differ only in case are
                ' separate keys even though = ignores case here. The first row for a SKU is kept,
                ' and each later repeat adds one entry to duplicate.
                If SixPlanList.ContainsKey(planItem.SKU) = False Then
                    SixPlanList.Add(planItem.SKU, planItem)
                Else
                    duplicate.Add(planItem.SKU)
                End If
            Next
            ' If any SKU repeats, the list goes to 重複SKU.txt on the desktop, replacing an older
            ' copy. End then terminates the whole application, so this run updates no goods row.
            If duplicate.Count > 0 Then
                Dim duplicateSKU As String = ""
                For Each line In duplicate
                    duplicateSKU = duplicateSKU & line & vbNewLine
                Next
                MsgBox("ＳＫＵの重複が存在します。重複するＳＫＵを、デスクトップに「重複SKU.txt」として書き出しますので、" & vbNewLine _
                       & "このファイルを参考にして、重複するＳＫＵ商品をアマゾンから削除してください。削除した商品は、ＳＫＵを変更してアマゾンから再出品してください。" & vbNewLine _
                       & "その後、再びデータ取り込みを行ってください。")
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop + "\重複SKU.txt", duplicateSKU, False)
                End

            End If


            For Each sixItem In SixPlanList
                ' The lookup uses the trimmed SKU, while the dictionary key is untrimmed. A
                ' GoodsID of 0 or less means no matching row.
                Dim goodsItem As Goods = dbGoods.getGoodsBySKU(sixItem.Value.SKU.Trim)
                If goodsItem.GoodsID > 0 Then
                    goodsItem.PurchasePrice = sixItem.Value.Siirene
                    dbGoods.UpdateGoods(goodsItem)
                End If
                ProcessCount = ProcessCount + 1
                ' Progress counts distinct SKUs in the dictionary, not file rows.
                txtCount6Plan.Text = ProcessCount & "/" & SixPlanList.Count
                Application.DoEvents()
            Next
            MsgBox("データ取り込みが完了しました。", MsgBoxStyle.Information, "データ取り込み")

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnSansyoAmtsPremium_Click(sender As Object, e As EventArgs) Handles btnSansyoAmtsPremium.Click
        Dim dlg As New OpenFileDialog
        dlg.RestoreDirectory = True
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtAmtsPremium.Text = dlg.FileName
        End If
    End Sub

    ''' <summary>
    ''' Imports a tab-separated Shift-JIS file. Goods whose SKU already exists get the new purchase
    ''' price, and each other SKU is inserted as a new goods row.
    ''' </summary>
    Private Sub btnExeAmtsPremium_Click(sender As Object, e As EventArgs) Handles btnExeAmtsPremium.Click
        Try
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\SymerenDataBase.mdb"
            If myConnection.State = ConnectionState.Open Then
                myConnection.Close()
            End If
            myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + destFile
            Dim RecordCount As Integer
            Dim ProcessCount As Integer
            txtCountAmtsPremium.Text = ""
            ' Pieces are split on carriage returns. Blank pieces, such as the one after a final
            ' line break, fail the Trim test and are skipped.
            Dim lines As String() = My.Computer.FileSystem.ReadAllText(txtAmtsPremium.Text, System.Text.Encoding.GetEncoding("shift-jis")).Split(vbCr)
            Dim AmtsPremiumList As New Generic.Dictionary(Of String, AmtsPremium)
            Dim duplicate As New Generic.List(Of String)
            Dim duplicateReport As New Generic.List(Of String)
            Dim errorList As New Generic.List(Of AmtsPremium)
            For i As Integer = 1 To lines.Length - 1
                Dim line As String = lines(i)
                If line.Trim = "" Then
                    Continue For
                End If
                Dim word As String() = line.Split(vbTab)
                ' A row needs at least 25 tab-separated fields.
                If word.Length < 25 Then
                    Continue For
                End If
                Dim premiumItem As New AmtsPremium(word)
                RecordCount = RecordCount + 1
                If premiumItem.SKU = "" Then
                    errorList.Add(premiumItem)
                End If
                ' Only rows with SyuppinnSu above zero are kept. A SKU that repeats only on rows
                ' with 0 is neither imported nor reported as a duplicate.
                If premiumItem.SyuppinnSu > 0 Then
                    If AmtsPremiumList.ContainsKey(premiumItem.SKU) = False Then
                        AmtsPremiumList.Add(premiumItem.SKU, premiumItem)
                    Else
                        duplicate.Add(premiumItem.SKU)
                    End If
                End If
            Next
            ' As in btnExe6Plan_Click, any duplicate writes 重複SKU.txt and ends the application
            ' before any database change.
            If duplicate.Count > 0 Then
                Dim duplicateSKU As String = ""
                For Each line In duplicate
                    duplicateSKU = duplicateSKU & line & vbNewLine
                Next
                MsgBox("ＳＫＵの重複が存在します。重複するＳＫＵを、デスクトップに「重複SKU.txt」として書き出しますので、" & vbNewLine _
                       & "このファイルを参考にして、重複するＳＫＵ商品をアマゾンから削除してください。削除した商品は、ＳＫＵを変更してアマゾンから再出品してください。" & vbNewLine _
                       & "その後、再びデータ取り込みを行ってください。")
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop + "\重複SKU.txt", duplicateSKU, False)
                End

            End If


            For Each ap In AmtsPremiumList
                Dim goodsItem As Goods = dbGoods.getGoodsBySKU(ap.Value.SKU.Trim)
                If goodsItem.GoodsID > 0 Then
                    goodsItem.PurchasePrice = ap.Value.Siire
                    dbGoods.UpdateGoods(goodsItem)
                Else
                    Dim ampsp As AmtsPremium = ap.Value
                    ' Single quotes are doubled for the SQL string literals, so O'Neil becomes
                    ' O''Neil. The title is first cut to its first 100 characters, counted before
                    ' the doubling.
                    Dim title As String = ampsp.Title
                    If title.Length > 100 Then
                        title = title.Substring(0, 100)
                    End If
                    title = Replace(title, "'", "''")
                    Dim comment As String = Replace(ampsp.Comment, "'", "''")
                    Dim sku As String = Replace(ampsp.SKU, "'", "''")
                    Dim yobi As String
                    ' Yobi gets a Category: prefix only when the product group has non-blank text,
                    ' so Books becomes Category:Books. A blank group leaves Yobi empty.
                    If ampsp.ProductGroup.Trim.Length > 0 Then
                        yobi = "Category:" & Replace(ampsp.ProductGroup.Trim, "'", "''")
                    Else
                        yobi = ""
                    End If
                    ' Values follow the column list in order. CurrentPrice and ExhibitPrice both
                    ' take SyuppinKakaku, Product-id-type is fixed at 1, PriceUpDate is today's
                    ' short date, Quantity is 1 and Media is empty. Numbers and flags go in
                    ' unquoted; text and dates go in single quotes.
                    Dim sqlAddGoods As String = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
                    sqlAddGoods = sqlAddGoods + "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
                    sqlAddGoods = sqlAddGoods + "[Product-id-type],[NotPriceChange],[PriceUpDate],[LowPrice],[HighPrice],[Yobi],[Quantity],[Media])"
                    sqlAddGoods = sqlAddGoods + " Values ('" & title & "','" & sku & "','" & ampsp.SyuppinBi.ToShortDateString & "',"
                    sqlAddGoods = sqlAddGoods & ampsp.Siire & "," & ampsp.SyuppinKakaku & "," & ampsp.SyuppinKakaku & ","
                    sqlAddGoods = sqlAddGoods & ampsp.SyuppinRanking & "," & ampsp.GenzaiRanking & "," & ampsp.Condition & ",'"
                    sqlAddGoods = sqlAddGoods + comment & "','" & Replace(ampsp.ASIN, "'", "''") & "'," & ampsp.Kaigai & ","
                    sqlAddGoods = sqlAddGoods & 1 & "," & ampsp.isNotPriceChange & ",'" & Now.ToShortDateString & "',"
                    sqlAddGoods = sqlAddGoods & ampsp.Kagen & "," & ampsp.Jogen & ",'" & yobi & "'," & 1 & ",'')"
                    WriteDB(sqlAddGoods)
                End If
                ProcessCount = ProcessCount + 1
                txtCountAmtsPremium.Text = ProcessCount & "/" & AmtsPremiumList.Count
                Application.DoEvents()
            Next
            MsgBox("データ取り込みが完了しました。", MsgBoxStyle.Information, "データ取り込み")

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Only records the path in txtGAGA for btnExeGAGA_Click; dialog errors are shown and logged.
    ''' </summary>
    Private Sub btnSansyouGAGA_Click(sender As Object, e As EventArgs) Handles btnSansyouGAGA.Click
        Try
            Dim dlg As New OpenFileDialog
            dlg.RestoreDirectory = True
            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtGAGA.Text = dlg.FileName
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Imports a comma-separated Shift-JIS file. Unlike the other imports, it walks goods rows
    ''' rather than file entries. Only goods with Quantity above 0 and a SKU found in the file are
    ''' updated, and no rows are inserted.
    ''' </summary>
    Private Sub btnExeGAGA_Click(sender As Object, e As EventArgs) Handles btnExeGAGA.Click
        Try
            Dim destFile As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\SymerenDataBase.mdb"
            If myConnection.State = ConnectionState.Open Then
                myConnection.Close()
            End If
            myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + destFile
            Dim RecordCount As Integer
            Dim ProcessCount As Integer
            txtCountGAGA.Text = ""
            Dim lines As String() = My.Computer.FileSystem.ReadAllText(txtGAGA.Text, System.Text.Encoding.GetEncoding("shift-jis")).Split(vbCr)
            Dim GAGAList As New Generic.Dictionary(Of String, GAGA)
            Dim duplicate As New Generic.List(Of String)
            Dim duplicateReport As New Generic.List(Of String)
            Dim errorList As New Generic.List(Of GAGA)
            For i As Integer = 1 To lines.Length - 1
                Dim line As String = lines(i)
                If line.Trim = "" Then
                    Continue For
                End If
                ' A row needs at least 20 comma-separated pieces.
                Dim word As String() = line.Split(",")
                If word.Length < 20 Then
                    Continue For
                End If
                Dim GAGAitem As New GAGA(word)
                RecordCount = RecordCount + 1
                If GAGAitem.SKU = "" Then
                    errorList.Add(GAGAitem)
                End If
                ' Keys are trimmed, so " A1" and "A1" count as the same SKU. The first row for a
                ' key wins, later ones only go into duplicate, and the run continues.
                If GAGAList.ContainsKey(GAGAitem.SKU.Trim) = False Then
                    GAGAList.Add(GAGAitem.SKU.Trim, GAGAitem)
                Else
                    duplicate.Add(GAGAitem.SKU)
                End If
            Next

            ' All matching rows are turned into Goods objects before any update, so UpdateGoods
            ' writes back while no reader over goods is in use.
            Dim ds As DataSet = ReadDB("SELECT * FROM goods where (goods.Quantity > 0)", "goods")
            Dim goodsList As New Generic.List(Of Goods)
            If IsNothing(ds) = False Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    Dim rowGoods As New Goods(dr)
                    goodsList.Add(rowGoods)
                Next
            End If
            For Each goodsItem In goodsList
                Dim gagaData As GAGA
                ' The stored SKU is looked up as is, without trimming, against the trimmed keys.
                If GAGAList.TryGetValue(goodsItem.SKU, gagaData) Then
                    ' The genre is stored in Yobi under the Category key through addYobi. Ranking,
                    ' prices, price limits and the no-price-change flag are overwritten from the
                    ' file.
                    goodsItem.addYobi("Category", gagaData.Genre)
                    goodsItem.CurrentRanking = gagaData.Rank
                    goodsItem.PurchasePrice = gagaData.Siire
                    goodsItem.ExhibitPrice = gagaData.SyuppinKakaku
                    goodsItem.HighPrice = gagaData.Jogen
                    goodsItem.LowPrice = gagaData.Kagen
                    goodsItem.NotPriceChange = gagaData.isNotPriceChange
                    dbGoods.UpdateGoods(goodsItem)
                End If
                ProcessCount = ProcessCount + 1
                ' Progress counts goods rows with stock, whether or not the file had their SKU.
                txtCountGAGA.Text = ProcessCount & "/" & goodsList.Count
                Application.DoEvents()
            Next
            MsgBox("データ取り込みが完了しました。", MsgBoxStyle.Information, "データ取り込み")

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnExeGanso_Click(sender As Object, e As EventArgs) Handles btnExeGanso.Click
    End Sub

    ''' <summary>
    ''' Only records the path in txtGanso; dialog errors are shown and logged.
    ''' </summary>
    Private Sub btnSanshoGanso_Click(sender As Object, e As EventArgs) Handles btnSanshoGanso.Click
        Try
            Dim dlg As New OpenFileDialog
            dlg.RestoreDirectory = True
            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtGanso.Text = dlg.FileName
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub
End Class
End Namespace
