' Handles the F4 upload of the input grid, the grid's right-click menu items and the ordering of
' the comment tabs. Upload walks every grid row that has an 入力 value, checks the matching
' SyuppinGoodsInfo, and gathers the GD of rows that pass. The list is handed to ExhibitUpload and
' FileBackup, and each row is then inserted into the local goods table. When RemoteOrderCommand is
' "EXHIBIT", a failed check sets a status code instead of showing a dialog. The tab menu items
' move or drop a TabPage, then persist the order through saveSelvotroComment and reload it with
' setCommentDic.
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window

Namespace Symeren
Partial Public Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form

#Region "ファンクションキー"

    'F4 アップロード
    Private Sub btnUpload_Click(sender As System.Object, e As System.EventArgs) Handles btnUpload.Click
        ' Each grid row is matched to datasource.List by its row index, so the grid and the bound
        ' list must stay in the same order. In interactive mode the first failed check shows a
        ' message and ends the upload with nothing sent. In remote mode every row is still checked
        ' and only a flag and a status code are recorded.
        Try
            Dim Title As String
            Dim orgComment As String
            Dim comment As String
            Dim sku As String
            Dim Query As String
            Dim Quantity As Integer

            ' GoodsList gathers the GD objects to upload, and isMsgBox marks a failed remote run.
            ' RemoteOrderStatus starts at 1000 and each later failing check overwrites it, so the
            ' reported code is the last one set. For example, a row missing its ASIN (1010)
            ' followed by a row with no price (1011) reports 1011.
            Dim GoodsList As New List(Of Goods)
            Dim isMsgBox As Boolean = False
            Dim RemoteOrderStatus = 1000
            ' dgvIndex goes up for every grid row, input or not, so it matches the grid row index
            ' used to move the cursor to a prohibited row.
            Dim dgvIndex = 0
            For Each dgvGoodsRow As DataGridViewRow In dgvInputData.Rows
                If dgvGoodsRow.Cells("入力").Value IsNot Nothing Then
                    Dim goodsInfo = CType(datasource.List.Item(dgvGoodsRow.Index), SyuppinGoodsInfo)
                    ' For an ebooks row with no data, remote mode sets the flag but leaves the
                    ' status code alone; the no-data check just below then sets 1010.
                    If Not goodsInfo.isDataGet AndAlso goodsInfo.Aｶﾃｺﾞﾘ.ToLower.Contains("ebooks") Then
                        If RemoteOrderCommand = "EXHIBIT" Then
                            isMsgBox = True
                        Else
                            MsgBox("電子書籍のデータがあります。灰色の行を削除してください。", MsgBoxStyle.Critical, "警告メッセージ")
                            Exit Sub
                        End If
                    End If
                    If Not goodsInfo.isDataGet Then
                        If RemoteOrderCommand = "EXHIBIT" Then
                            isMsgBox = True
                            RemoteOrderStatus = 1010
                        Else
                            MsgBox("データ取得を行ってから、アップロードしてください", MsgBoxStyle.Information, "確認メッセージ")
                            Exit Sub
                        End If
                    End If
                    ' These checks apply only to rows whose data was fetched, so a row that was
                    ' never fetched is reported by the isDataGet check alone.
                    If goodsInfo.isDataGet AndAlso goodsInfo.isGetASIN = False Then
                        If RemoteOrderCommand = "EXHIBIT" Then
                            isMsgBox = True
                            RemoteOrderStatus = 1010
                        Else
                            MsgBox("アマゾンに存在しないデータがあります。赤い行を削除してください。", MsgBoxStyle.Critical, "警告メッセージ")
                            Exit Sub
                        End If
                    End If
                    If goodsInfo.isDataGet AndAlso goodsInfo.isGetPrice = False Then
                        If RemoteOrderCommand = "EXHIBIT" Then
                            isMsgBox = True
                            RemoteOrderStatus = 1011
                        Else
                            MsgBox("価格未取得のデータがあります。再度、データ取得を行ってください。", MsgBoxStyle.Critical, "警告メッセージ")
                            Exit Sub
                        End If
                    End If
                    ' The price text must exist and pass IsNumeric even when the fetch flags are
                    ' set.
                    If goodsInfo.価格 Is Nothing OrElse Not IsNumeric(goodsInfo.価格) Then
                        If RemoteOrderCommand = "EXHIBIT" Then
                            isMsgBox = True
                            RemoteOrderStatus = 1011
                        Else
                            MsgBox("価格未取得のデータがあります。再度、データ取得を行ってください。", MsgBoxStyle.Critical, "警告メッセージ")
                            Exit Sub
                        End If
                    End If

                    If goodsInfo.isDataGet AndAlso goodsInfo.isGetASIN Then

                        ' The prohibited-ASIN scan stops at the first match, and interactive mode
                        ' also moves the grid cursor to that row before showing it.
                        For Each limitSyuppinASIN In UtilSymeren.SyuppinLimitList
                            If goodsInfo.ASIN = limitSyuppinASIN Then
                                If RemoteOrderCommand = "EXHIBIT" Then
                                    isMsgBox = True
                                    RemoteOrderStatus = 1011
                                    Exit For
                                Else
                                    dgvInputData.CurrentCell = dgvInputData.Item(0, dgvIndex)
                                    MsgBox("この商品は出品禁止ASINに指定されています。" & vbCr & vbCr &
                                           "ASIN " & goodsInfo.ASIN & vbCr &
                                           "SKU " & goodsInfo.SKU & vbCr &
                                           "タイトル " & goodsInfo.タイトル, MsgBoxStyle.Critical, "出品制限")
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If

                    ' Answering anything but Yes to the duplicate prompt cancels the whole upload,
                    ' not just that row.
                    If goodsInfo.isSameAsinCond Then
                        If RemoteOrderCommand = "EXHIBIT" Then
                            isMsgBox = True
                            RemoteOrderStatus = 1012
                        Else
                            If vbYes <> MsgBox("重複登録の商品" & vbCr & vbLf &
                             "「" & goodsInfo.タイトル & "」" & vbCr & vbLf &
                             "があります。重複状態のままアップロードしますか？", MsgBoxStyle.YesNo, "警告メッセージ") Then
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Once any row has set isMsgBox in remote mode, later rows are no longer
                    ' added; the upload is skipped anyway on that path.
                    If RemoteOrderCommand = "EXHIBIT" AndAlso isMsgBox Then
                    Else
                        ' A row is uploaded only when GD, its ProductId and a positive
                        ' CurrentPrice are all present. Otherwise it is skipped without a message
                        ' and status 1013 is recorded, which is reported only if a remote failure
                        ' is also flagged.
                        If goodsInfo.GD IsNot Nothing AndAlso goodsInfo.GD.ProductId IsNot Nothing AndAlso goodsInfo.GD.CurrentPrice > 0 Then
                            ' The comment is stored back into GD.Comment with CR, LF and tab
                            ' removed, so the list handed to ExhibitUpload carries it on one
                            ' line. For example, a'b + CRLF + c becomes a'bc.
                            comment = Replace(goodsInfo.GD.Comment, vbCrLf, "", 1, -1, CompareMethod.Text)
                            comment = Replace(comment, vbLf, "", 1, -1, CompareMethod.Text)
                            comment = Replace(comment, vbCr, "", 1, -1, CompareMethod.Text)
                            comment = Replace(comment, vbTab, "", 1, -1, CompareMethod.Text)
                            goodsInfo.GD.Comment = comment

                            ' When GD already holds a ShipGroup, it is replaced with the row's own
                            ' ShipGroup; when it holds none, it is set to an empty string.
                            If goodsInfo.GD.ShipGroup IsNot Nothing Then
                                goodsInfo.GD.ShipGroup = goodsInfo.ShipGroup
                            Else
                                goodsInfo.GD.ShipGroup = ""
                            End If

                            GoodsList.Add(goodsInfo.GD)
                        Else
                            RemoteOrderStatus = 1013
                        End If
                    End If
                End If
                dgvIndex += 1
            Next

            ' No uploadable rows counts as a remote failure; interactively the user is told and
            ' nothing is written.
            If GoodsList.Count = 0 Then
                If RemoteOrderCommand = "EXHIBIT" Then
                    isMsgBox = True
                Else
                    MsgBox("出品可能な商品が１件も存在しません", MsgBoxStyle.Information, "確認メッセージ")
                    Exit Sub
                End If
            End If

            ' On a remote failure the status is reported, a message is raised and the grid's data
            ' is cleared, so the rejected rows are discarded.
            If isMsgBox Then
                UtilSymeren.PutRemoteOrderStatus(RemoteOrderStatus)
                RaiseEvent Message("出品に失敗しました（リモコン出品）。")
                datasource.Clear()
            Else
                If Not RemoteOrderCommand = "EXHIBIT" Then
                    ' Cancelling here returns before any file or database write.
                    If vbCancel = MsgBox(GoodsList.Count & "件アップロードします。", MsgBoxStyle.OkCancel, "確認メッセージ") Then Exit Sub
                End If

                'ファイルへ出品情報書き込み（バックアップを取る）
                'マーケットプレイスの判定
                UtilSymeren.ExhibitUpload(GoodsList, "EntryGoods.txt", isFBA)
                ' The upload file is written first and then backed up under the same name. The
                ' database inserts come only after this, so an exception here leaves the local
                ' table untouched.
                UtilSymeren.FileBackup("EntryGoods.txt", "Quatetia", isFBA, "EntryGoods_Log")

                'ローカルＤＢへ書き込み
                For Each dgvGoodsRow As DataGridViewRow In dgvInputData.Rows
                    If dgvGoodsRow.Cells("入力").Value IsNot Nothing Then
                        Dim goodsInfo = CType(datasource.List.Item(dgvGoodsRow.Index), SyuppinGoodsInfo)

                        If goodsInfo.GD IsNot Nothing AndAlso goodsInfo.GD.ProductId IsNot Nothing AndAlso goodsInfo.GD.CurrentPrice > 0 Then

                            Title = goodsInfo.GD.Title
                            ' The title is cut to 100 characters before quotes are doubled, so the
                            ' stored text can be longer. For example, 100 characters with two
                            ' apostrophes become 102.
                            If Title.Length > 100 Then
                                Title = Title.Substring(0, 100)
                            End If
                            ' Single quotes are doubled so the values can sit inside quoted SQL
                            ' string literals.
                            Title = Replace(Title, "'", "''", 1, -1, CompareMethod.Text)
                            orgComment = Replace(goodsInfo.GD.Comment, "'", "''", 1, -1, CompareMethod.Text)
                            sku = Replace(goodsInfo.GD.SKU, "'", "''", 1, -1, CompareMethod.Text)
                            ' FBA rows are stored with a quantity of 0 rather than GD.Quantity.
                            If isFBA Then
                                Quantity = 0
                            Else
                                Quantity = goodsInfo.GD.Quantity
                            End If

                            'Title・ExhibitDate・PurchasePrice・CurrentPrice・ExhibitPrice・ExhibitRanking・CurrentRanking・Item - condition・Item - note as 'User Comment'))
                            Query = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice]," &
                                "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally]," &
                                "[Product-id-type],[NotPriceChange],[PriceUpDate],[LowPrice],[HighPrice],[Yobi],[Quantity],[Media])" &
                               " Values ('" & Title & "','" & sku & "','" & Format(Now, "yyyy/MM/dd") & "'," &
                               goodsInfo.GD.PurchasePrice & "," & goodsInfo.GD.CurrentPrice & "," & goodsInfo.GD.ExhibitPrice & "," &
                               goodsInfo.GD.ExhibitRanking & "," & goodsInfo.GD.ExhibitRanking & "," & goodsInfo.GD.Condition & ",'" &
                                orgComment & "','" & Replace(goodsInfo.GD.ProductId, "'", "''") & "'," & goodsInfo.GD.OverSeaShip & "," &
                               goodsInfo.GD.ProductIdType & "," & goodsInfo.GD.NotPriceChange & ",'" & Replace(CStr(goodsInfo.GD.PriceUpDate), "'", "''") & "'," &
                               goodsInfo.GD.LowPrice & "," & goodsInfo.GD.HighPrice & ",'" &
                               Replace(goodsInfo.GD.Yobi, "'", "''") & "'," & Quantity & ",'" & Replace(goodsInfo.GD.Media, "'", "''") & "')"

                            ' One insert is executed per uploaded row.
                            UtilSymeren.WriteDB(Query)
                        End If
                    End If
                Next

                ' Both branches clear the grid's data. The CSV branch also runs ExportFile and,
                ' interactively, tells the user about the linked file created on the desktop.
                If Parameters.isQuatetiaCsv Then
                    ExportFile()
                    If RemoteOrderCommand = "EXHIBIT" Then
                        If isFBA Then
                            RaiseEvent Message(GoodsList.Count & "件のデータ(FBA)をアップロードしました（リモコン出品）。")
                        Else
                            RaiseEvent Message(GoodsList.Count & "件のデータをアップロードしました（リモコン出品）。")
                        End If
                    Else
                        MessageBox.Show(GoodsList.Count & "件のデータを、アマゾンへアップロードしました。" & vbCr & vbLf & "デスクトップに疾風連動ファイルを作成しましたので、" & vbCr & vbLf & "メインパソコンのせど楽の「ツール」→「疾風からの取り込み」で取り込んでください。", "完了通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If isFBA Then
                            RaiseEvent Message(GoodsList.Count & "件のデータ(FBA)をアップロードしました（疾風出品）。")
                        Else
                            RaiseEvent Message(GoodsList.Count & "件のデータをアップロードしました（疾風出品）。")
                        End If
                    End If
                    datasource.Clear()
                Else
                    If RemoteOrderCommand = "EXHIBIT" Then
                        If isFBA Then
                            RaiseEvent Message(GoodsList.Count & "件のデータ(FBA)をアップロードしました（リモコン出品）。")
                        Else
                            RaiseEvent Message(GoodsList.Count & "件のデータをアップロードしました（リモコン出品）。")
                        End If
                    Else
                        MessageBox.Show("アマゾンへのアップロードが完了しました。", "完了通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If isFBA Then
                            RaiseEvent Message(GoodsList.Count & "件のデータ(FBA)をアップロードしました（疾風出品）。")
                        Else
                            RaiseEvent Message(GoodsList.Count & "件のデータをアップロードしました（疾風出品）。")
                        End If
                    End If
                    datasource.Clear()
                End If

                ' Status 9 is reported only after a remote run reaches this point without failing.
                If RemoteOrderCommand = "EXHIBIT" Then
                    UtilSymeren.PutRemoteOrderStatus(9)
                End If
            End If

        Catch ex As Exception
            ' Exceptions are logged, and the dialog is suppressed in remote mode so no window
            ' waits for input. This path neither clears the data nor reports a remote status.
            UtilSymeren.ErrorLog(ex.ToString(), False)
            If Not RemoteOrderCommand = "EXHIBIT" Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub AmazonカタログページToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AmazonカタログページToolStripMenuItem.Click
        ' Both guards catch a missing selection and a selected row past the end of
        ' datasource.List, such as the grid's trailing new row. The product page for the ASIN then
        ' opens through the shell's default handler.
        Try
            '行を選択していない場合
            If dgvInputData.SelectedRows.Count = 0 Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            If dgvInputData.SelectedRows(0).Index >= datasource.List.Count Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            Dim goodsInfo As SyuppinGoodsInfo = datasource.List.Item(dgvInputData.SelectedRows(0).Index)

            If goodsInfo.ASIN Is Nothing OrElse goodsInfo.ASIN.Trim.Length = 0 Then
                MsgBox("ASINが取得できていません。データ取得を実行してください", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            System.Diagnostics.Process.Start("https://www.amazon.co.jp/gp/product/" & goodsInfo.ASIN & "/ref=as_li_tf_tl?ie=UTF8&tag=YOUR-ASSOCIATE-TAG&linkCode=as2&camp=247&creative=1211&creativeASIN=" & goodsInfo.ASIN)

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub Amazon出品者ページToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Amazon出品者ページToolStripMenuItem.Click
        ' Same guards as the catalog item, but this opens the offers page for used condition,
        ' keyed by the row's ASIN.
        Try
            '行を選択していない場合
            If dgvInputData.SelectedRows.Count = 0 Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            If dgvInputData.SelectedRows(0).Index >= datasource.List.Count Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            Dim goodsInfo As SyuppinGoodsInfo = datasource.List.Item(dgvInputData.SelectedRows(0).Index)

            If goodsInfo.ASIN Is Nothing OrElse goodsInfo.ASIN.Trim.Length = 0 Then
                MsgBox("ASINが取得できていません。データ取得を実行してください", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            System.Diagnostics.Process.Start("https://www.amazon.co.jp/dp/" & goodsInfo.ASIN & "/ref=olp-opf-redir?aod=1&ie=UTF8&condition=used")

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub 詳細ToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles 詳細ToolStripMenuItem1.Click
        ' This needs a selected input row with an ASIN and a ListMatchRes. A missing ListMatchRes
        ' also clears isGetASIN, so the upload later treats the row as absent from Amazon.
        Try
            '行を選択していない場合
            If dgvInputData.SelectedRows.Count = 0 Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            If datasource.List.Count <= dgvInputData.SelectedRows(0).Index Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            Dim goodsInfo As SyuppinGoodsInfo = datasource.List.Item(dgvInputData.SelectedRows(0).Index)

            '入力行でない場合
            If goodsInfo.入力 Is Nothing Then
                Exit Sub
            End If

            If goodsInfo.ASIN Is Nothing OrElse goodsInfo.ASIN.Trim = "" Then
                MsgBox("ASINが取得できていません。データ取得を実行してください", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            If goodsInfo.ListMatchRes Is Nothing Then
                goodsInfo.isGetASIN = False
                MsgBox("データ取得を実行してください", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            '出品のMenuフォームへ遷移
            SyosaiMenuFrm = New frmSelvotroSyosaiMenu(goodsInfo)
            ' The detail dialog edits goodsInfo in place and is modal, so the checks below see its
            ' changes.
            SyosaiMenuFrm.ShowDialog()

            ' Setting CurrentPrice to 0 excludes the row at upload, which needs a positive price,
            ' until data is fetched again; the orange colour marks the row.
            If Not goodsInfo.isGetPrice Then
                dgvInputData.SelectedRows(0).DefaultCellStyle.BackColor = Color.Orange
                goodsInfo.GD.CurrentPrice = 0
                MsgBox("商品が変更されましたので、再度、データ取得してください。", MsgBoxStyle.Critical, "確認メッセージ")
            End If

            ' Selection moves to the last grid row, so the next right-click must reselect the row
            ' it wants.
            dgvInputData.Rows(dgvInputData.Rows.Count - 1).Selected = True
            dgvInputData.Refresh()

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

    Private Sub 一番前にToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 一番前にToolStripMenuItem.Click
        ' The first tab is already in front, so nothing is done. The page is removed and
        ' reinserted at index 0, and NowTabIndex follows it before the order is saved and
        ' CommentDic reloaded.
        Try
            If tabComment.SelectedIndex = 0 Then Exit Sub
            Dim selID = tabComment.SelectedIndex

            ' タブページを取得
            Dim tabpage = tabComment.TabPages(selID)

            ' タブから除去
            tabComment.TabPages.Remove(tabpage)

            ' 先頭に挿入
            tabComment.TabPages.Insert(0, tabpage)
            ' 選択状態にする (クリックしたときに行う場合は不要)
            tabComment.SelectTab(tabpage)

            '並び順に更新する
            NowTabIndex = 0
            saveSelvotroComment()
            setCommentDic()

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub 一つ前にToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 一つ前にToolStripMenuItem.Click
        ' A tab moves one place earlier; for example, the tab at 3 is removed and reinserted at 2.
        Try
            If tabComment.SelectedIndex = 0 Then Exit Sub
            Dim selID = tabComment.SelectedIndex

            ' タブページを取得
            Dim tabpage = tabComment.TabPages(selID)

            ' タブから除去
            tabComment.TabPages.Remove(tabpage)

            ' 一つ前に挿入
            tabComment.TabPages.Insert(selID - 1, tabpage)

            ' 選択状態にする (クリックしたときに行う場合は不要)
            tabComment.SelectTab(tabpage)

            '並び順に更新する
            NowTabIndex = selID - 1
            saveSelvotroComment()
            setCommentDic()

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub 一つ後ろにToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 一つ後ろにToolStripMenuItem.Click
        ' The last tab cannot move later. After removal, inserting at selID + 1 puts it one place
        ' later; for example, tab 1 of 4 is reinserted at 2 among the remaining 3.
        Try
            If tabComment.SelectedIndex = tabComment.TabPages.Count - 1 Then Exit Sub
            Dim selID = tabComment.SelectedIndex

            ' タブページを取得
            Dim tabpage = tabComment.TabPages(selID)

            ' タブから除去
            tabComment.TabPages.Remove(tabpage)

            ' 一つ後ろに挿入
            tabComment.TabPages.Insert(selID + 1, tabpage)

            ' 選択状態にする (クリックしたときに行う場合は不要)
            tabComment.SelectTab(tabpage)

            '並び順に更新する
            NowTabIndex = selID + 1
            saveSelvotroComment()
            setCommentDic()

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub 一番後ろにToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 一番後ろにToolStripMenuItem.Click
        ' After removal, inserting at the current Count appends the page at the end, and
        ' NowTabIndex becomes the new last index.
        Try
            If tabComment.SelectedIndex = tabComment.TabPages.Count - 1 Then Exit Sub
            Dim selID = tabComment.SelectedIndex

            ' タブページを取得
            Dim tabpage = tabComment.TabPages(selID)

            ' タブから除去
            tabComment.TabPages.Remove(tabpage)

            ' 末尾に挿入
            tabComment.TabPages.Insert(tabComment.TabPages.Count, tabpage)

            ' 選択状態にする (クリックしたときに行う場合は不要)
            tabComment.SelectTab(tabpage)

            '並び順に更新する
            NowTabIndex = tabComment.TabPages.Count - 1
            saveSelvotroComment()
            setCommentDic()

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub 削除ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 削除ToolStripMenuItem.Click
        ' Removing the tab and its CommentDic entry is followed by rebuilding the saved string
        ' from the dictionary, with keys and values trimmed. This uses dictionary order, not tab
        ' order as saveSelvotroComment does. The comment setting for the current FBA or non-FBA
        ' mode is replaced, and the non-FBA path also reports RemoteCategoryList.
        Try
            Dim selID = tabComment.SelectedIndex

            ' タブページを取得
            Dim tabpage = tabComment.TabPages(selID)

            ' タブから除去
            tabComment.TabPages.Remove(tabpage)
            ' The tab Name is the CommentDic key, the same key saveSelvotroComment looks up.
            CommentDic.Remove(tabpage.Name)

            Dim builder = New StringBuilder
            For Each keyCom In CommentDic
                builder.Append(keyCom.Key.Trim & ":" & keyCom.Value.Trim & ",")
            Next

            ' Only the trailing comma is dropped, so an empty dictionary gives an empty string.
            If builder.Length > 0 Then builder.Remove(builder.Length - 1, 1)

            If isFBA Then
                Parameters.SelvotroFBAComment = builder.ToString.Trim
            Else
                Parameters.SelvotroComment = builder.ToString.Trim
                Dim catList As String = ""
                For Each categoryCode In CommentDic
                    If catList = "" Then
                        catList = catList & categoryCode.Key.Trim
                    Else
                        catList = catList & "," & categoryCode.Key.Trim
                    End If
                Next
                UtilSymeren.PutRemoteCategory(RemoteCategoryList)
            End If

            ' The tab that took the deleted tab's place is selected, or the previous one if the
            ' last tab was deleted. For example, deleting index 2 of 3 selects 1; when no tabs
            ' remain, nothing is selected.
            If tabComment.TabPages.Count > selID Then
                tabComment.SelectTab(selID)
            ElseIf 0 < tabComment.TabPages.Count Then
                tabComment.SelectTab(selID - 1)
            End If

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The setting is rebuilt as name:comment pairs in the current tab order, so tabs A and B with
    ''' comments x and y give "A:x,B:y". Each tab Name must be a CommentDic key, or the lookup
    ''' throws to the caller's Catch. With no tabs, the setting becomes an empty string.
    ''' </summary>
    Private Sub saveSelvotroComment()

        Dim builder = New StringBuilder

        For Each e As TabPage In tabComment.TabPages
            builder.Append(e.Name & ":" & CommentDic(e.Name) & ",")
        Next

        If builder.Length > 0 Then
            If isFBA Then
                Parameters.SelvotroFBAComment = builder.Remove(builder.Length - 1, 1).ToString
            Else
                Parameters.SelvotroComment = builder.Remove(builder.Length - 1, 1).ToString
            End If
        Else
            If isFBA Then
                Parameters.SelvotroFBAComment = ""
            Else
                Parameters.SelvotroComment = ""
            End If
        End If
    End Sub

    Private Sub 削除ToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles 削除ToolStripMenuItem1.Click
        Try
            ' The context-menu delete passes the same sender and arguments to btnSakujo_Click, and
            ' the error handling here covers anything that call lets through.
            btnSakujo_Click(sender, e)
        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

End Class
End Namespace
