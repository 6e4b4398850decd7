' Pushes optimized prices from a result table to the marketplace and writes changed product data
' back to the local database, from this price-change form. UpLoad reads rows from a supplied table
' or from the grid and keeps only goods in stock. It clamps each new price, then splits the goods
' into a list to upload and a list to save. In its Finally block it restores the form and, in
' continuous mode, schedules the next optimization run. The form's state is shared through
' checkboxes, OptimizationTimesHT, AllUploadCount and isPriceChangeFinish. The remaining handlers
' open marketplace pages or show details for the selected grid row.
Imports VB = Microsoft.VisualBasic
Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole upload in one pass. isConfirm chooses message boxes over label text,
    ''' isSymerenRegistOnly skips the marketplace upload and saves to the database only, and dt
    ''' overrides the grid's table. When chkSuccessively is checked, the call is one chunk of a
    ''' split run, so progress and UI reset are left to the final chunk.
    ''' </summary>
    Private Sub UpLoad(ByVal Frm As Form, ByVal isConfirm As Boolean, ByVal isSymerenRegistOnly As Boolean, Optional ByVal dt As DataTable = Nothing)
        Dim sw As New Stopwatch()
        sw.Start()
        setCtrl(Cursors.WaitCursor, Me.Cursor)
        If chkSuccessively.Checked = False Then setCtrl(ProgressBar1.Minimum, ProgressBar1)
        If isSymerenRegistOnly = False Then setCtrl("アップロード中・・・", Me.lblProcess)
        ' The action buttons stay disabled for the whole run because DoEvents inside the row loop
        ' would otherwise let a second click start a nested upload.
        setCtrl(False, Me.btnExcell)
        setCtrl(False, Me.btnCansel)
        setCtrl(False, Me.btnUpLoad)
        setCtrl(False, Me.btnSymerenRegiste)
        Try
            Dim RCount As Integer
            Dim tempDataTable As DataTable
            If dt IsNot Nothing Then
                tempDataTable = dt
            Else

                ' The grid's DataSource is read late-bound and must expose a table member. If it
                ' is null, tempDataTable is left unset.
                If Not DataGrid1.DataSource.table Is Nothing Then
                    tempDataTable = DataGrid1.DataSource.table
                End If
            End If
            Dim existGoods As New List(Of Integer)
            ' Only goods with stock are eligible. If the query returns Nothing, existGoods stays
            ' empty and every row is skipped further down.
            Dim db As DataSet = UtilSymeren.ReadDB("SELECT GoodsId FROM goods WHERE goods.Quantity>0", "goods")
            If db IsNot Nothing Then
                For Each r As DataRow In db.Tables(0).Rows
                    existGoods.Add(r(0))
                Next
            End If
            Dim UpLoadList As New List(Of Goods)
            Dim DBList As New List(Of Goods)
            ' The maximum leaves room past one tick per row for the upload step. With 55 rows it
            ' is 55 + Int(5.5) + 1 = 61.
            If chkSuccessively.Checked = False Then setCtrl(tempDataTable.Rows.Count + Int(tempDataTable.Rows.Count / 10) + 1, ProgressBar1)
            'アップリストに登録
            For Each r As DataRow In tempDataTable.Rows
                Dim beforePrice As Integer
                Dim afterPrice As Integer
                Dim PriceNotChg As Boolean
                Dim OriginalPriceNotChg As Boolean
                Dim shippingPriceChg As Boolean
                Dim purchasePrice As Integer
                Dim MyAmazonPriceChg As Boolean
                Dim beforeHighPrice As Integer
                Dim beforeLowPrice As Integer
                Dim g As Goods
                RCount = RCount + 1
                If chkSuccessively.Checked = False Then setCtrl(RCount, ProgressBar1)
                Application.DoEvents()
                ' A row without a Goods object cannot be processed. It is reported with its SKU,
                ' or with a placeholder when the SKU is null, and skipped.
                If IsDBNull(r("goods")) Then
                    setCtrl("データに不備がありましたので、パスします。" & IIf(IsDBNull(r("SKU")) = True, "SKU不明", r("SKU")), lblProcess)
                    Continue For
                Else
                    g = r("goods")
                End If
                ' Rows with a non-positive target price never reach either list.
                If r("afterPrice") <= 0 Then Continue For
                If existGoods.Contains(g.GoodsID) = False Then Continue For
                ' The old bounds are kept before being overwritten so the change check further
                ' down can spot edits. A non-numeric cell becomes 0, which at the clamp means no
                ' ceiling and, for LowPrice, no floor.
                beforeHighPrice = g.HighPrice
                If IsNumeric(r("HighPrice")) Then g.HighPrice = r("HighPrice") Else g.HighPrice = 0
                beforeLowPrice = g.LowPrice
                If IsNumeric(r("LowPrice")) Then g.LowPrice = r("LowPrice") Else g.LowPrice = 0
                afterPrice = r("afterPrice")
                ' Clamping runs only when NotPriceChange is present and false. A floor is applied
                ' first: the market low for eligible non-FBA goods, the environment minimum for
                ' other non-FBA goods, or FBALowPrice for FBA goods. LowPrice then raises the
                ' price and HighPrice caps it last. If the floors leave 800 with LowPrice 1000 and
                ' HighPrice 950, the result is 1000 and then 950, so the ceiling wins.
                If Not IsDBNull(r("NotPriceChange")) AndAlso Not r("NotPriceChange") Then
                    If g.isFBA = False Then
                        If getMarketPlacePrimeJudgment(g, MarketPlacePrimeShipGroup) AndAlso MarketLowPrice > afterPrice Then
                            afterPrice = MarketLowPrice
                        Else
                            If DataBase.dbEnvironment.Environment.CPUnderPrice > afterPrice Then afterPrice = DataBase.dbEnvironment.Environment.CPUnderPrice
                        End If
                    End If
                    If g.isFBA AndAlso afterPrice < FBALowPrice Then afterPrice = FBALowPrice
                    If afterPrice < g.LowPrice Then afterPrice = g.LowPrice
                    If g.HighPrice > 0 And afterPrice > g.HighPrice Then afterPrice = g.HighPrice
                End If
                ' This must run before CurrentPrice is overwritten on the next lines, because it
                ' compares the fetched marketplace price with the price stored before this run.
                If g.isMyAmazonDataGet AndAlso g.myAmazonPrice <> g.CurrentPrice Then MyAmazonPriceChg = True Else MyAmazonPriceChg = False
                If IsNumeric(r("ranking")) Then g.CurrentRanking = r("ranking") Else g.CurrentRanking = -1
                g.CurrentPrice = afterPrice
                ' A null NotPriceChange is treated as locked (True).
                If Not IsDBNull(r("NotPriceChange")) Then PriceNotChg = r("NotPriceChange") Else PriceNotChg = True
                OriginalPriceNotChg = g.NotPriceChange
                g.NotPriceChange = PriceNotChg
                '価格が高くなった場合は商品登録日時を更新
                If CInt(r("beforePrice")) < afterPrice Then g.PriceUpDate = VB.Now
                ' Only goods whose price differs from the row's before price are uploaded.
                ' Unchanged goods record the current BoosterLevel under their ID, and the Finally
                ' block persists that value.
                If CInt(r("beforePrice")) <> afterPrice Then
                    UpLoadList.Add(g)
                Else
                    OptimizationTimesHT(g.GoodsID) = BoosterLevel
                End If
                If IsNumeric(r("shippingPrice")) AndAlso g.ShippingPriceShow <> CInt(r("shippingPrice")) Then
                    g.addYobi("ShippingPrice", r("shippingPrice"))
                    shippingPriceChg = True
                Else
                    shippingPriceChg = False
                End If
                ' The old purchase price is kept so a changed SiirePrice still marks the goods for
                ' saving.
                purchasePrice = g.PurchasePrice
                If IsNumeric(r("SiirePrice")) Then g.PurchasePrice = CInt(r("SiirePrice"))
                '商品データ更新があるものは追加
                If (CInt(r("beforePrice")) = afterPrice) = False _
                    Or (OriginalPriceNotChg = PriceNotChg) = False _
                    Or (beforeHighPrice = g.HighPrice) = False _
                    Or (beforeLowPrice = g.LowPrice) = False _
                    Or g.isNoTitle = True _
                    Or g.Condition = 0 _
                    Or (g.CurrentRanking = -1) = False _
                    Or (g.OriginalCurrentPrice > 0 AndAlso g.OriginalCurrentPrice <> CInt(r("beforePrice"))) _
                    Or shippingPriceChg _
                    Or MyAmazonPriceChg _
                    Or purchasePrice <> g.PurchasePrice Then
                    ' Goods are saved when any tracked field changed, the title is missing, the
                    ' condition is unset, or a numeric ranking was read. Because of the ranking
                    ' test, nearly every ranked row is rewritten. A condition of 0 is stored as 1.
                    If g.Condition = 0 Then g.Condition = 1
                    DBList.Add(g)
                End If
            Next
            If isSymerenRegistOnly = False And UpLoadList.Count > 0 Then
                If chkSuccessively.Checked = False Then setCtrl(ProgressBar1.Maximum, ProgressBar1)
                ' The upload goes through the PriceChange.txt file, and a copy of that file is
                ' then kept under the PriceChange_Log label.
                UtilSymeren.ExhibitPriceChange(Frm, UpLoadList, "PriceChange.txt")
                UtilSymeren.FileBackup("PriceChange.txt", "", False, "PriceChange_Log")
            End If
            ' s1 holds the upload phase time. The stopwatch is reset so the second measurement
            ' covers only the database write.
            sw.Stop()
            Dim s1 = sw.Elapsed.TotalSeconds.ToString()
            sw.Reset()

            sw.Start()
            ' The fast option writes every collected item in one call. Otherwise each item gets
            ' its own price-change update.
            If chkFastDB.Checked Then
                If DBList.Count > 0 Then UtilSymeren.WriteDBAll(DBList)
            Else
                For Each g As Goods In DBList
                    DataBase.dbGoods.UpdateGoodsPriceChange(g)
                Next
            End If

            sw.Stop()
            ' The timings are posted to the remote log only until a fixed cutoff date.
            If Date.Now < CDate("2018/3/12") Then mk2logPost("S:PriceUpload " + s1 + "s DBchange " + sw.Elapsed.TotalSeconds.ToString() + "s")
            ' The counter grows with every call and numbers the chunks in the split-upload
            ' message.
            AllUploadCount = AllUploadCount + 1
            If isSymerenRegistOnly = False Then
                If chkSuccessively.Checked = False Then
                    If UpLoadList.Count > 0 Then RaiseEvent Message("価格最適化後、" & UpLoadList.Count & "件アップロードされました。")
                Else
                    If UpLoadList.Count > 0 Then RaiseEvent Message("価格最適化後、" & UpLoadList.Count & "件分割アップロードされました(" & AllUploadCount & "回目)。")
                End If
            Else
                RaiseEvent Message(UpLoadList.Count & "件せど楽に登録されました。")
            End If
            If isConfirm = True And isSymerenRegistOnly = False Then
                setCtrl("", lblProcess)
                If UpLoadList.Count > 0 Then
                    MessageBox.Show("アマゾンへのアップロード完了しました。", "アップロード確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("価格が変更された商品がありませんので、アップロードされませんでした。", "アップロード確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf isConfirm = True And isSymerenRegistOnly = True Then
                MessageBox.Show("せど楽への登録が完了しました。", "せど楽登録確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf isConfirm = False And isSymerenRegistOnly = False Then
                setCtrl("アップロード完了", lblProcess)
            End If
        Catch ex As ApplicationException
            UtilSymeren.ErrorLog(ex.ToString, False)
            If chkRenzokuSaitekika.Checked Then
                RaiseEvent Message("価格最適化アップロードエラー")
            Else
                MsgBox(ex.ToString)
            End If
            setCtrl(True, Me.btnSymerenRegiste)
        Catch ex As System.Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            If isSymerenRegistOnly = False Then
                Dim msg = "アップロードにてエラーが発生しました。" & vbCrLf & "アマゾンのウェブサービスにて不具合が発生している可能性があります。時間をあけてから再度アップロードを行うか、手動アップロードを行ってください。" & vbCrLf &
                "システムメッセージ【" & ex.ToString & "】"
                If chkRenzokuSaitekika.Checked Then
                    RaiseEvent Message("価格最適化アップロードエラー")
                Else
                    MsgBox(msg, MsgBoxStyle.Exclamation, "確認メッセージ")
                End If
                setCtrl(True, Me.btnSymerenRegiste)
            Else
                MessageBox.Show("せど楽登録時にエラーが発生しました。" & vbCrLf & "システムメッセージ【" & ex.ToString & "】", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Finally
            ' A split run skips cleanup until isPriceChangeFinish marks its last chunk, which
            ' keeps the UI locked between chunks. The flag is cleared at the end of this block.
            If (chkSuccessively.Checked = False) OrElse (isPriceChangeFinish = True) Then
                '自動化設定がされていた場合、連続最適化を開始
                Try
                    ' Entries with a positive level are joined as "id:level" pairs, and the
                    ' trailing comma is then dropped. For example, {101:2, 205:0, 330:1} is stored
                    ' as "101:2,330:1". Any failure here is ignored so that UI cleanup still runs.
                    If BoosterLevel > 0 Then
                        Dim sb As New System.Text.StringBuilder
                        For Each k As Integer In OptimizationTimesHT.Keys
                            If OptimizationTimesHT.Item(k) > 0 Then
                                sb.Append(k.ToString() & ":" & OptimizationTimesHT.Item(k).ToString() & ",")
                            End If
                        Next
                        If sb.Length > 0 Then
                            sb.Remove(sb.Length - 1, 1)
                        End If
                        UtilSymeren.WriteDB("UPDATE [Parameters] SET [Value]='" & sb.ToString() & "' WHERE [Key]='OptimizationTimesHT'")
                    End If
                Catch ex As Exception

                End Try
                setCtrl("", lblProcess)
                setCtrl(ProgressBar1.Maximum, ProgressBar1)
                setCtrl(Cursors.Default, Me.Cursor)
                setCtrl(True, Me.btnExcell)
                setCtrl(True, Me.btnCansel)
                setCtrl(True, Me.btnUpLoad)
                setCtrl(True, Me.btnSymerenRegiste)

                ' The next run is due the interval after now, but a run never restarts within 20
                ' minutes of PriceChgStartTime. With an interval of 0 it waits until the start
                ' time plus 20 minutes. Otherwise it delays the next start by 20 minus the span; for
                ' an interval of 5 and a run that started 3 minutes ago, the span is 8 and the next
                ' start is in 17 minutes.
                If chkRenzokuSaitekika.Checked Then
                    NextStartTime = VB.Now.AddMinutes(numSaitekikaKankaku.Value)

                    Dim SpanMinutes As TimeSpan = NextStartTime - PriceChgStartTime
                    If numSaitekikaKankaku.Value = 0 Then
                        If SpanMinutes.TotalMinutes <= 20 Then NextStartTime = PriceChgStartTime.AddMinutes(20)
                    Else
                        If SpanMinutes.TotalMinutes <= 20 Then NextStartTime = NextStartTime.AddMinutes(20 - SpanMinutes.TotalMinutes)
                    End If

                    ProcessSpecificTimerError()
                    ' The timer is re-armed so the next cycle starts on its own. The progress bar
                    ' is reset and only the upload button stays enabled while waiting.
                    SaitekikaTimer.AutoReset = True
                    SaitekikaTimer.Enabled = True
                    setCtrl(ProgressBar1.Minimum, ProgressBar1)
                    ' One minute is added before the countdown is taken, so the shown minutes
                    ' round up. The hours part appears only when at least an hour remains. A start
                    ' 17 min 30 s away becomes 18 min 30 s and is shown as 18 minutes.
                    Dim str As String = IIf(NextStartTime.AddMinutes(1).Subtract(VB.Now).Hours > 0, NextStartTime.AddMinutes(1).Subtract(VB.Now).Hours & "時間", "") & NextStartTime.AddMinutes(1).Subtract(VB.Now).Minutes & "分後に価格最適化再開"
                    setCtrl(str, lblProcess)
                    setCtrl(str, Me)
                    setCtrl(False, Me.btnExcell)
                    setCtrl(False, Me.btnCansel)
                    setCtrl(True, Me.btnUpLoad)
                    setCtrl(False, Me.btnSymerenRegiste)
                End If
                setCtrl(Cursors.Default, Me)
                If isPriceChangeFinish = True Then isPriceChangeFinish = False
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Posts a status line as form data with the seller credentials, the message and the current
    ''' time. The reply is decoded as Shift-JIS and only written to the console.
    ''' </summary>
    Private Sub mk2logPost(ByVal str As String)
        Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        '送信するデータ
        'HTMLのフォームと同様に、キーとパラメータを「&」でつなぐ
        Dim postData As String = "sellerid=" & UtilSymeren.SellerID & "&passwordid=" & UtilSymeren.PasswordID & "&mesmes=" & str & "&uptime=" & Now & "&status=1"
        'バイト型配列に変換
        Dim byteData As Byte() = System.Text.Encoding.ASCII.GetBytes(postData)

        'WebRequestの作成
        Dim WebReq As System.Net.WebRequest
        ' The final endpoint comes from VendorUrl applied to the base address.
        Dim url As String = UtilAzure.VendorUrl("https://www.log-server.example/mk2log.php")
        WebReq = System.Net.WebRequest.Create(url)
        WebReq.Method = "POST"
        WebReq.ContentType = "application/x-www-form-urlencoded"
        ' The declared length must equal the bytes written to the request stream, or the request
        ' is rejected.
        WebReq.ContentLength = byteData.Length

        'データをPOST送信するためのStreamを取得
        Dim reqStream As System.IO.Stream = WebReq.GetRequestStream()
        'ポストするデータを書き込む
        reqStream.Write(byteData, 0, byteData.Length)
        reqStream.Close()

        Dim WebRes = WebReq.GetResponse()
        Dim ResStream = WebRes.GetResponseStream()
        Dim sr As New System.IO.StreamReader(ResStream, sjisEnc)
        Console.WriteLine(sr.ReadToEnd())
        sr.Close()
    End Sub
    ''' <summary>
    ''' A manual click asks for confirmation dialogs, performs the marketplace upload and takes its
    ''' rows from the grid.
    ''' </summary>
    Private Sub btnUpLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpLoad.Click
        Try
            UpLoad(Me, True, False)
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub MenuItem1_Click_1(sender As Object, e As EventArgs) Handles MenuItem1.Click
        Try
            ' Column 2 of the selected grid row holds the ASIN that is passed into the product
            ' page address.
            Dim rowindex = DataGrid1.CurrentCell.RowNumber
            Dim asin As String = DataGrid1(rowindex, 2)
            System.Diagnostics.Process.Start("http://www.amazon.co.jp/gp/product/" & asin & "/ref=as_li_tf_tl?ie=UTF8&tag=YOUR_ASSOCIATE_TAG&linkCode=as2&camp=247&creative=1211&creativeASIN=" & asin)


        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Try
            Dim rowindex = DataGrid1.CurrentCell.RowNumber
            Dim asin As String = DataGrid1(rowindex, 2)
            ' Opens the used-condition offer page for the selected row's ASIN in the default
            ' browser.
            System.Diagnostics.Process.Start("https://www.amazon.co.jp/dp/" & asin & "/ref=olp-opf-redir?aod=1&ie=UTF8&condition=used")
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Try

            ' Column 0 must hold a Goods object, which is true only for the optimization result
            ' view. Otherwise the cast fails and the handler below explains this.
            Dim g As Goods = DataGrid1(DataGrid1.CurrentCell.RowNumber, 0)
            ' A SKU in invalidList is assumed to be suspended on the marketplace, so a warning is
            ' shown instead of the details.
            If invalidList.Contains(g.SKU) Then
                MsgBox("Amazonで出品停止となっている可能性があります。セラーセントラルで確認をお願いします。", vbExclamation, "せど楽")
            Else
                ' Shows the grid columns together with the stored and fetched prices and the five
                ' ProcRec processing notes. The new price is shown as column 12 plus column 14.
                MsgBox(DataGrid1(DataGrid1.CurrentCell.RowNumber, 1) & vbCrLf & _
                       DataGrid1(DataGrid1.CurrentCell.RowNumber, 4) & " " & DataGrid1(DataGrid1.CurrentCell.RowNumber, 2) & vbCrLf & _
                       DataGrid1(DataGrid1.CurrentCell.RowNumber, 3) & vbCrLf & _
                       "せど楽DB内価格：" & g.CurrentPrice & "　アマゾン取得価格：" & g.myAmazonPrice & vbCrLf & _
                       "------------------------------------------------------------------------" & vbCrLf & _
                       vbCrLf & g.ProcRec1 & g.ProcRec2 & g.ProcRec3 & g.ProcRec4 & g.ProcRec5 & vbCrLf & _
                       "改後価格:" & DataGrid1(DataGrid1.CurrentCell.RowNumber, 12) & "+" & DataGrid1(DataGrid1.CurrentCell.RowNumber, 14) & "円" & vbCrLf & Version, MsgBoxStyle.Information, "せど楽")
            End If
        Catch ex As Exception
            ' The cast failure is recognized by its message text. Any other error is taken to mean
            ' an empty row was selected.
            If ex.Message.Contains("Symeren.Goods' にキャストできませ") Then
                MessageBox.Show("「価格最適化処理内容確認」は、「価格最適化　－　結果一覧　－」でのみ表示できます。「スタート」を押してください。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show("商品情報が無いところを選択しています。確認してください。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

End Class
End Namespace
