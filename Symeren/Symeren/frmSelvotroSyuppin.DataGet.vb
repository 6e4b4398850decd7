' Fetches Amazon product data for every filled row of the listing grid when the data-get button is
' clicked, then prices each row and flags rows that need attention. It makes four passes over the
' rows in order. The first pass validates 12-digit codes and sets the form field isJAN. The second
' looks up product matches per row. The third groups rows that have an ASIN but no price into
' batches of 20 for one bulk goods fetch per batch, then prices each row and copies market data
' onto it. The last colours rows by outcome and builds one summary message. Each row's data object
' is `datasource.List(row.Index)`, so grid order and list order must stay aligned. The EXHIBIT
' remote command suppresses both dialogs.
Option Explicit On
Imports Symeren.PriceChange
Imports Symeren.MwsResultClient

Namespace Symeren
Partial Public Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception not caught per row aborts the rest of the passes, is logged, and is shown in a
    ''' dialog unless the command is EXHIBIT. The Finally block restores the cursor in every case.
    ''' </summary>
    Private Sub btnDataGet_Click(sender As Object, e As EventArgs) Handles btnDataGet.Click
        Try
            ' An empty grid returns before the cursor changes or any parameters load.
            If Me.dgvInputData.Rows.Count = 0 Then
                Exit Sub
            End If
            For Each row As DataGridViewRow In dgvInputData.Rows
                If row.Cells("入力").Value IsNot Nothing Then
                    Dim s As String = CType(row.Cells("入力").Value, String)
                    ' ASCII and full-width hyphens are removed first. For example
                    ' "4-901234-567890" becomes "4901234567890", which has 13 digits and so skips
                    ' the JAN check.
                    s = s.Replace("-", "")
                    s = s.Replace("－", "")
                    ' Only an all-numeric 12-digit entry is tested, after a leading "0" is added
                    ' to make 13 digits. Longer or non-numeric entries pass through unchecked.
                    If s.Length = 12 AndAlso IsNumeric(s) = True Then
                        If IsValidJAN("0" & s) Then
                            ' isJAN is only ever set to True in this method and is never cleared
                            ' here. So a single valid 12-digit row makes the second pass mark
                            ' every processed row with isJAN12 = True.
                            isJAN = True
                        Else
                            Dim result As DialogResult = System.Windows.Forms.MessageBox.Show(CStr(row.Cells("入力").Value) & "入力が間違っています、再入力してください。", "エラー", System.Windows.Forms.MessageBoxButtons.OK)
                            ' A single bad code stops the whole click before any lookup runs, so
                            ' the grid is left unchanged.
                            Exit Sub
                        End If
                    End If
                End If
            Next
            If Me.RemoteOrderCommand <> "EXHIBIT" Then
                ' The Yes/No confirmation is shown only when the command is not EXHIBIT.
                If vbNo = MsgBox("データ取得を行いますか？", MsgBoxStyle.YesNo, "確認メッセージ") Then
                    Exit Sub
                End If
            End If
            ' Pricing parameters are loaded once, before any row is looked up or priced.
            frmPriceChgMWS.GetParametersForPriceChange()
            ' This progress total assumes one row without input, which every pass skips because
            ' its 入力 is Nothing. With 11 grid rows the title reads "…/10".
            Dim cnt As Integer = Me.dgvInputData.Rows.Count - 1 ' データ取得数
            ' The original title is kept so that each progress message is appended to it, and it
            ' is restored at the end.
            Dim WrkText As String = Me.Text
            Me.Cursor = Cursors.WaitCursor ' カーソルをビジー状態にする
            Dim dataGetcnt As Integer = 0

            For Each row As DataGridViewRow In dgvInputData.Rows
                If row.Cells("入力").Value IsNot Nothing Then
                    Dim SGI As SyuppinGoodsInfo = CType(Me.datasource.List(row.Index), SyuppinGoodsInfo)
                    ' GoodsID records the grid row index, tying the goods data back to its row.
                    SGI.GD.GoodsID = row.Index

                    If Not SGI.入力 Is Nothing AndAlso SGI.入力.Trim() <> "" Then
                        ' Rows that already have an ASIN are looked up again only when isMulti is
                        ' set. This keeps a rerun from repeating finished lookups.
                        If Not SGI.isGetASIN Or (SGI.isMulti) Then

                            'JANかISBN−10で検索
                            SGI.isJAN12 = isJAN
                            SGI.setMWSGoodsData()
                            dataGetcnt += 1
                            Me.Text = WrkText & " データ取得（ASIN,タイトル取得中・・・）" & dataGetcnt & "/" & cnt ' タイトルバーにメッセージを表示する

                            ' DoEvents lets the title-bar progress repaint during the long lookup
                            ' loop.
                            Application.DoEvents()
                            '該当商品が複数存在する行を黄色にする。
                            If SGI.ListMatchRes.Products.Count > 1 Then
                                row.DefaultCellStyle.BackColor = Color.Yellow
                            ElseIf SGI.isDataGet AndAlso SGI.ListMatchRes.Products.Count = 0 Then '価格取得NGについて
                                row.DefaultCellStyle.BackColor = Color.Red
                            End If
                        End If
                    End If
                End If
            Next
            ' Rows are grouped into batches of 20. For example, 45 eligible rows give batches of
            ' 20, 20 and 5; the final partial batch is added after the loop.
            Dim cardList As New List(Of SyuppinGoodsInfo)
            Dim SGIlistsList As New List(Of List(Of SyuppinGoodsInfo))
            For Each row As DataGridViewRow In Me.dgvInputData.Rows
                If row.Cells("入力").Value IsNot Nothing Then
                    Dim SGI As SyuppinGoodsInfo = CType(Me.datasource.List(row.Index), SyuppinGoodsInfo)
                    If SGI.PC IsNot Nothing AndAlso (SGI.価格 Is Nothing OrElse SGI.価格.Trim() = "") Then
                        ' A PC left by an earlier run fills a blank 価格 with its price, so a rerun
                        ' skips a row only when isGetPrice is also set.
                        SGI.価格 = CStr(SGI.PC.Price)
                    End If
                    If SGI.isGetASIN Then
                        'ASIN取得出来ている場合
                        If SGI.ASIN IsNot Nothing AndAlso SGI.ASIN.Trim() <> "" Then
                            '価格出来ていない場合も
                            If Not (SGI.isGetPrice AndAlso (SGI.価格 IsNot Nothing AndAlso SGI.価格.Trim().Length <> 0)) Then

                                cardList.Add(SGI)
                                If cardList.Count = 20 Then
                                    SGIlistsList.Add(cardList)
                                    cardList = New List(Of SyuppinGoodsInfo)
                                End If


                            End If
                        End If

                    End If
                End If
            Next

            ' This adds the leftover partial batch, so a count that is not a multiple of 20 still
            ' gets priced.
            If cardList.Count > 0 Then
                SGIlistsList.Add(cardList)
            End If

            ' The counter is reused for the pricing stage and advances by whole batches. For
            ' example, with 45 rows the title shows 20, 40, then 45.
            dataGetcnt = 0


            Dim CG As New PriceChange.PriceChange
            ' tibori is the fallback price used when no offer can be bought and teika is 0.
            Dim tibori As Integer = 5000

            For Each SGIlists As List(Of SyuppinGoodsInfo) In SGIlistsList
                dataGetcnt += SGIlists.Count
                Me.Text = WrkText & " データ取得（最適化価格取得中・・・）" & dataGetcnt & "/" & cnt ' タイトルバーにメッセージを表示する
                Application.DoEvents()
                '繰り返し処理

                If SGIlists.Count > 0 Then
                    ' The bulk fetch runs once per batch, before the per-row pricing below reads
                    ' SGI.GI.
                    GoodsInfo.MWSgetGoodsInfosForSelvotroSyuppin(SGIlists)
                End If


                For Each SGI As SyuppinGoodsInfo In SGIlists
                    ' The outer Catch logs the error and moves on to the next row. One failing row
                    ' therefore leaves its later fields unset without stopping the batch.
                    Try
                        Try

                            ' If PriceChange throws, isNotCompare is set and the error is rethrown
                            ' with the search text included, so the outer log names the row.
                            SGI.PC = CG.PriceChange(SGI.GI, CStr(SGI.teika), SGI.せど楽ｺﾝﾃﾞｨｼｮﾝ)
                        Catch ex As Exception
                            SGI.isNotCompare = True
                            Throw New ApplicationException("FrmSelvotroSyuppin.PriceChange.btnDataGet_Click(データ取得時の価格最適化) " & vbCrLf & "検索文字(" & SGI.入力 & ")" & vbCrLf & ex.ToString)
                        End Try

                        ' isGetPrice is set only after PriceChange has returned. The final pass
                        ' uses it to detect rows whose data was fetched but never priced.
                        SGI.isGetPrice = True
                        ' With no buyable offers the price comes from teika. Example: teika 1500
                        ' on an isOnlyOne item gives 1500 + CPOnlyOnePrice; otherwise it gives
                        ' 1500. A teika of 0 gives 5000.
                        If SGI.PC.status = "NoBuyableOffers" Then
                            If SGI.teika <> 0 Then
                                If CG.isOnlyOne(SGI.GI) Then
                                    SGI.PC.Price = SGI.teika + DataBase.dbEnvironment.Environment.CPOnlyOnePrice
                                Else
                                    SGI.PC.Price = SGI.teika
                                End If
                            Else
                                SGI.PC.Price = tibori
                            End If

                            ' A price typed by the user is kept; only a blank 価格 takes the
                            ' computed price.
                            If SGI.価格 = "" Then
                                SGI.価格 = CStr(SGI.PC.Price)
                            End If

                        ElseIf SGI.Aｶﾃｺﾞﾘ = "Book" AndAlso SGI.Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ = "11(新品)" Then
                            '本で新品の場合
                            SGI.価格 = CStr(SGI.teika)
                            ' A new book always lists at teika with optimisation turned off,
                            ' overriding any price already in 価格.
                            SGI.最適化 = "しない"
                        ElseIf SGI.価格 = "" Then
                            SGI.価格 = CStr(SGI.PC.Price)
                        End If
                        ' CurrentPrice follows the displayed price, while ExhibitPrice always
                        ' takes the computed price. A non-numeric 価格 makes CDec throw, and the
                        ' outer Catch then logs it.
                        If SGI.価格 <> "" Then
                            SGI.GD.CurrentPrice = CDec(SGI.価格)
                        Else
                            SGI.GD.CurrentPrice = SGI.PC.Price
                        End If
                        SGI.GD.ExhibitPrice = SGI.PC.Price
                        ' Category and ship group are attached to the goods object before
                        ' getShippingPrice receives that same object.
                        SGI.GI.objGoods.addYobi("Category", SGI.Aｶﾃｺﾞﾘ)
                        If Not SGI.ShipGroup Is Nothing Then SGI.GI.objGoods.addYobi("ShipGroup", SGI.ShipGroup)
                        SGI.実際送料 = CStr(UtilSymeren.getShippingPrice(SGI.GI))
                        SGI.ﾗﾝｷﾝｸﾞ = CStr(SGI.GI.GoodsOtherSeller.SalesRank1)
                        SGI.GD.ExhibitRanking = SGI.GI.GoodsOtherSeller.SalesRank1
                        SGI.GD.CurrentRanking = SGI.GI.GoodsOtherSeller.SalesRank1
                        ' Total listings is the sum of used, new and collector quantities.
                        Dim totalListings As Integer = SGI.GI.GoodsOtherSeller.UsedQuantity + SGI.GI.GoodsOtherSeller.NewQuantity + SGI.GI.GoodsOtherSeller.CollectorQuantity
                        SGI.総出品数 = CStr(totalListings)

                        If SGI.GI.GoodsOtherSeller.CartNew IsNot Nothing Then
                            ' Cart text is an optional "A" for an Amazon offer, then price "+"
                            ' shipping, then the point text. Example: an Amazon offer at 1200 with
                            ' 350 shipping gives "A1200+350" plus whatever ShowAmazonPoint
                            ' returns.
                            SGI.新品Cart = CStr(IIf(SGI.GI.GoodsOtherSeller.CartNew.isAmazon, "A", "") & SGI.GI.GoodsOtherSeller.CartNew.Price & "+" & SGI.GI.GoodsOtherSeller.CartNew.ShippingPrice & ShowAmazonPoint(SGI.GI.GoodsOtherSeller.CartNew.AmazonPoint))
                        Else
                            SGI.新品Cart = ""
                        End If

                        If SGI.GI.GoodsOtherSeller.CartUsed IsNot Nothing Then
                            SGI.中古Cart = CStr(IIf(SGI.GI.GoodsOtherSeller.CartUsed.isAmazon, "A", "") & SGI.GI.GoodsOtherSeller.CartUsed.Price & "+" & SGI.GI.GoodsOtherSeller.CartUsed.ShippingPrice & ShowAmazonPoint(SGI.GI.GoodsOtherSeller.CartUsed.AmazonPoint))
                        Else
                            SGI.中古Cart = ""
                        End If

                        '他の出品者
                        If SGI.GI.GoodsOtherSeller.OtherSellers.Count > 0 Then
                            ' Up to five other sellers fill slots 1 to 5 in list order. Missing
                            ' slots are set to "" so values from a previous run do not remain.
                            SGI.他１ｺﾝﾃﾞ = SGI.GI.GoodsOtherSeller.OtherSellers(0).DispCondition4K()
                            SGI.他１価格 = CStr(SGI.GI.GoodsOtherSeller.OtherSellers(0).Price) & "+" & CStr(SGI.GI.GoodsOtherSeller.OtherSellers(0).ShippingPrice) & ShowAmazonPoint(SGI.GI.GoodsOtherSeller.OtherSellers(0).AmazonPoint)
                        Else
                            SGI.他１ｺﾝﾃﾞ = ""
                            SGI.他１価格 = ""
                        End If

                        If SGI.GI.GoodsOtherSeller.OtherSellers.Count > 1 Then
                            SGI.他２ｺﾝﾃﾞ = SGI.GI.GoodsOtherSeller.OtherSellers(1).DispCondition4K()
                            SGI.他２価格 = CStr(SGI.GI.GoodsOtherSeller.OtherSellers(1).Price) & "+" & CStr(SGI.GI.GoodsOtherSeller.OtherSellers(1).ShippingPrice) & ShowAmazonPoint(SGI.GI.GoodsOtherSeller.OtherSellers(1).AmazonPoint)
                        Else
                            SGI.他２ｺﾝﾃﾞ = ""
                            SGI.他２価格 = ""
                        End If

                        If SGI.GI.GoodsOtherSeller.OtherSellers.Count > 2 Then
                            SGI.他３ｺﾝﾃﾞ = SGI.GI.GoodsOtherSeller.OtherSellers(2).DispCondition4K()
                            SGI.他３価格 = CStr(SGI.GI.GoodsOtherSeller.OtherSellers(2).Price) & "+" & CStr(SGI.GI.GoodsOtherSeller.OtherSellers(2).ShippingPrice) & ShowAmazonPoint(SGI.GI.GoodsOtherSeller.OtherSellers(2).AmazonPoint)
                        Else
                            SGI.他３ｺﾝﾃﾞ = ""
                            SGI.他３価格 = ""
                        End If

                        If SGI.GI.GoodsOtherSeller.OtherSellers.Count > 3 Then
                            SGI.他４ｺﾝﾃﾞ = SGI.GI.GoodsOtherSeller.OtherSellers(3).DispCondition4K()
                            SGI.他４価格 = CStr(SGI.GI.GoodsOtherSeller.OtherSellers(3).Price) & "+" & CStr(SGI.GI.GoodsOtherSeller.OtherSellers(3).ShippingPrice) & ShowAmazonPoint(SGI.GI.GoodsOtherSeller.OtherSellers(3).AmazonPoint)
                        Else
                            SGI.他４ｺﾝﾃﾞ = ""
                            SGI.他４価格 = ""
                        End If

                        If SGI.GI.GoodsOtherSeller.OtherSellers.Count > 4 Then
                            SGI.他５ｺﾝﾃﾞ = SGI.GI.GoodsOtherSeller.OtherSellers(4).DispCondition4K()
                            SGI.他５価格 = CStr(SGI.GI.GoodsOtherSeller.OtherSellers(4).Price) & "+" & CStr(SGI.GI.GoodsOtherSeller.OtherSellers(4).ShippingPrice) & ShowAmazonPoint(SGI.GI.GoodsOtherSeller.OtherSellers(4).AmazonPoint)
                        Else
                            SGI.他５ｺﾝﾃﾞ = ""
                            SGI.他５価格 = ""
                        End If


                        ' The row's final isNotCompare comes from the price result, replacing any
                        ' earlier value.
                        SGI.isNotCompare = SGI.PC.isNotCompare

                    Catch ex As Exception
                        UtilSymeren.ErrorLog(ex.ToString, False)

                    End Try
                Next
            Next

            ' Each flag records whether at least one row hit that case. Each flag adds one line to
            ' the summary message.
            Dim isSyutokuNg As Boolean = False
            Dim isNG As Boolean = False
            Dim isOk As Boolean = False
            Dim isPriceNg As Boolean = False
            Dim isComment As Boolean = False
            Dim isSameAsinCondCh As Boolean = False
            Dim isKindle As Boolean = False
            Dim isOldCasette As Boolean = False
            For Each row As DataGridViewRow In Me.dgvInputData.Rows
                If row.Cells("入力").Value IsNot Nothing Then
                    Dim SGI As SyuppinGoodsInfo = CType(Me.datasource.List(row.Index), SyuppinGoodsInfo)
                    '該当商品が複数存在する行を黄色にする。
                    If SGI.ListMatchRes IsNot Nothing AndAlso SGI.ListMatchRes.Products.Count > 1 Then
                        isOk = True
                        row.DefaultCellStyle.BackColor = Color.Yellow
                    End If
                    If Not SGI.isGetASIN Then
                        isNG = True
                        row.DefaultCellStyle.BackColor = Color.Red
                    End If
                    If SGI.ListMatchRes IsNot Nothing AndAlso SGI.ListMatchRes.Products.Count > 0 Then
                        'magazine
                        For iPr As Integer = 0 To SGI.ListMatchRes.Products.Count - 1
                            ' Only the candidate whose ASIN equals the row's ASIN cell is checked.
                            ' It counts when its binding contains "magazine" and it was published
                            ' more than 3500 days ago.
                            If SGI.ListMatchRes.Products(iPr).ASIN = row.Cells("ASIN").Value AndAlso SGI.ListMatchRes.Products(iPr).Binding IsNot Nothing AndAlso SGI.ListMatchRes.Products(iPr).Binding.Contains("magazine") Then
                                If SGI.ListMatchRes.Products(iPr).PublicationDate.AddDays(3500) < Now Then
                                    isOldCasette = True
                                    row.DefaultCellStyle.BackColor = Color.DarkKhaki
                                End If
                            End If
                        Next
                    End If
                    ' Data fetched but no price set means PriceChange never returned for this row,
                    ' for example because it threw.
                    If SGI.isDataGet AndAlso Not SGI.isGetPrice Then
                        isSyutokuNg = True
                        Try
                            UtilSymeren.ErrorLog("isSyutokuNG = True " & SGI.入力 & " SGI.isDataGet = " & CStr(SGI.isDataGet) & " SGI.isGetPrice = " & CStr(SGI.isGetPrice), False)
                        Catch ex As Exception
                            UtilSymeren.ErrorLog(ex.ToString, False) '20180215
                        End Try
                    End If

                    ' A price counts as a problem when it is missing or non-numeric, or when the
                    ' price status is not "Success". This includes NoBuyableOffers rows even after
                    ' teika filled their price.
                    If SGI.価格 Is Nothing OrElse Not IsNumeric(SGI.価格) _
                        OrElse (SGI.PC IsNot Nothing AndAlso SGI.PC.status <> "Success") Then
                        Dim priceStatus As String = ""
                        If SGI.PC IsNot Nothing Then
                            priceStatus = SGI.PC.status
                        End If
                        ' Cases where a price could not be decided are shown green for manual
                        ' pricing. Any other price failure is shown red and asks for a new fetch.
                        If SGI.isNotCompare OrElse priceStatus = "NoBuyableOffers" OrElse priceStatus = "AdoptDefaultPrice" Then
                            isPriceNg = True
                            row.DefaultCellStyle.BackColor = Color.GreenYellow
                        Else
                            isNG = True
                            row.DefaultCellStyle.BackColor = Color.Red
                            isSyutokuNg = True
                        End If
                        Try
                            If SGI.価格 Is Nothing Then
                                UtilSymeren.ErrorLog("isSyutokuNG = True " & SGI.入力 & " SGI.価格 is nothing", False)
                            Else
                                UtilSymeren.ErrorLog("isSyutokuNG = True " & SGI.入力 & " SGI.価格 = " & SGI.価格, False)

                            End If
                        Catch ex As Exception
                            UtilSymeren.ErrorLog(ex.ToString, False) '20180215
                        End Try
                    End If
                    ' Titles mentioning first editions, limited editions, extras or bundled items
                    ' highlight only the comment cell. A plain "付" anywhere in the title is enough
                    ' to trigger it.
                    If SGI.タイトル.Contains("初回") Or SGI.タイトル.Contains("限定") Or SGI.タイトル.Contains("特典") Or SGI.タイトル.Contains("コレクターズ・エディション") Or SGI.タイトル.Contains("同梱") Or SGI.タイトル.Contains("付") Then
                        isComment = True
                        row.Cells("コメント").Style.BackColor = Color.LightSkyBlue
                        row.Cells("コメント").Style.ForeColor = Color.Black
                    End If
                    ' Only the condition code before "(" is compared. For example "11(新品)" is
                    ' passed as "11".
                    If UtilSymeren.CheckSameAsinCond(SGI.ASIN, SGI.Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ.Split("("c)(0), SGI.コメント, Me.isFBA) Then
                        SGI.isSameAsinCond = True
                        isSameAsinCondCh = True
                        row.Cells("SKU").Style.BackColor = Color.Black
                        row.Cells("SKU").Style.ForeColor = Color.White
                        row.Cells("Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ").Style.BackColor = Color.Black
                        row.Cells("Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ").Style.ForeColor = Color.White
                        row.Cells("ASIN").Style.BackColor = Color.Black
                        row.Cells("ASIN").Style.ForeColor = Color.White
                        row.Cells("コメント").Style.BackColor = Color.Black
                        row.Cells("コメント").Style.ForeColor = Color.White
                    End If
                    ' The category test ignores case, so any category containing "ebooks" turns
                    ' the row gray.
                    If SGI.Aｶﾃｺﾞﾘ.ToLower().Contains("ebooks") Then
                        isKindle = True
                        row.DefaultCellStyle.BackColor = Color.Gray
                    End If
                End If
            Next

            dgvInputData.Refresh() 'ChangePriceの処理でデータが挿入されるため、１行目にデータが入っているように見える。これを無くす為、追加。

            ' Message lines appear in a fixed order, one for each flag that is set, after the
            ' completion line.
            Dim msg As String = "データ取得完了"
            If isSyutokuNg Then
                msg &= vbCrLf & "データ取得できていない商品があります。再度データ取得を行ってください。"
            End If
            If isPriceNg Then
                msg &= vbCrLf & "価格決定できなかったデータが存在します。緑で示していますので、手動で出品価格を設定するか、行を削除してください。"
            End If
            If isNG Then
                msg &= vbCrLf & "アマゾンに存在しないデータが存在します。赤で示していますので、行を削除してください。"
            End If
            If isOk Then
                msg &= vbCrLf & "該当商品が複数存在する行を黄色で示しています。右クリック→詳細から確認してください。"
            End If
            If isComment Then
                msg &= vbCrLf & "ＣＤ、ＤＶＤ、ステッカー等、付録の有無に注意する行のコメント欄を青色で示しています。確認の上でアップロードを行ってください。"
            End If
            If isSameAsinCondCh Then
                msg &= vbCrLf & "既に出品している商品から、ASIN・コンディション・コメントが同一の出品が見つかりました。SKU・Amazonコンディション・コメント・ASIN欄を黒色で示していますので、該当する行を修正してください。"
            End If
            If isKindle Then
                msg &= vbCrLf & "電子書籍の行を灰色で示しています。行を削除してください。"
            End If
            If isOldCasette Then
                msg &= vbCrLf & "3500日経過した雑誌の行を黄土色で示しています。手元の雑誌と合っているか発行年数を確認してください。"
            End If
            If Me.RemoteOrderCommand <> "EXHIBIT" Then
                ' Under EXHIBIT the summary is built but not shown.
                MsgBox(msg, MsgBoxStyle.Information, "確認メッセージ")
            End If
            ' Selecting the last row assumes the grid has at least one row, which the early exit
            ' guarantees.
            dgvInputData.Rows(Me.dgvInputData.Rows.Count - 1).Selected = True
            Me.Text = WrkText

        Catch ex As Exception
            ' Under EXHIBIT the error is only logged.
            UtilSymeren.ErrorLog(ex.ToString, False)
            If Me.RemoteOrderCommand <> "EXHIBIT" Then
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
            End If
        Finally
            Me.Cursor = Cursors.Default ' 容赦なくカーソルを戻す
        End Try
    End Sub


End Class
End Namespace
