' Drives the listing form's movement through the queued goods, the two ways of submitting that
' queue, numeric-key shortcuts for combo boxes, and browser launches for the current ASIN. Next
' and Previous pull a record from objcolGoods, render it with DispData and copy its hazard and
' battery attributes into form-level fields, which btnDangerous_Click later reads to set
' isHaveDangerousData. Both submit buttons call objcolGoods.exhibit, then reset the screen and
' replace objcolGoods with a new empty collection, so the queue is discarded only after exhibit
' returns without throwing. CreateHasouMoji turns the Amazon seller's handling hours and the
' publication date into a shipping-time label.
Namespace Symeren
Partial Public Class frmSyuppin
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Kept in step with Parameters.TimeOut by cmbTimeOut_SelectedIndexChanged.
	''' </summary>
	Dim TimeOut% '出品タイムアウト

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' nextGoods yields Nothing when there is no further record; the Else branch then
            ' blanks the screen so a new entry can be typed.
            objGoodsInfo = objcolGoods.nextGoods
            If Not IsNothing(objGoodsInfo) Then
                DispData(objGoodsInfo)

                ' Copy the hazmat and battery attributes of the displayed record into the
                ' form-level fields, so they describe the record now on screen.
                batteries_required = objGoodsInfo.GoodsRegist.batteries_required
                are_batteries_included = objGoodsInfo.GoodsRegist.are_batteries_included
                battery_cell_composition = objGoodsInfo.GoodsRegist.battery_cell_composition
                battery_type = objGoodsInfo.GoodsRegist.battery_type
                number_of_batteries = objGoodsInfo.GoodsRegist.number_of_batteries
                battery_weight = objGoodsInfo.GoodsRegist.battery_weight
                number_of_lithium_ion_cells = objGoodsInfo.GoodsRegist.number_of_lithium_ion_cells
                number_of_lithium_metal_cells = objGoodsInfo.GoodsRegist.number_of_lithium_metal_cells
                lithium_battery_packaging = objGoodsInfo.GoodsRegist.lithium_battery_packaging
                lithium_battery_energy_content = objGoodsInfo.GoodsRegist.lithium_battery_energy_content
                lithium_battery_weight = objGoodsInfo.GoodsRegist.lithium_battery_weight

                supplier_declared_dg_hz_regulation = objGoodsInfo.GoodsRegist.supplier_declared_dg_hz_regulation
                hazmat_united_nations_regulatory_id = objGoodsInfo.GoodsRegist.hazmat_united_nations_regulatory_id
                safety_data_sheet_url = objGoodsInfo.GoodsRegist.safety_data_sheet_url
                item_weight = objGoodsInfo.GoodsRegist.item_weight
                item_volume = objGoodsInfo.GoodsRegist.item_volume
                flash_point = objGoodsInfo.GoodsRegist.flash_point
                ghs_classification_class = objGoodsInfo.GoodsRegist.ghs_classification_class
                item_weight_unit_of_measure = objGoodsInfo.GoodsRegist.item_weight_unit_of_measure
                item_volume_unit_of_measure = objGoodsInfo.GoodsRegist.item_volume_unit_of_measure
                lithium_battery_energy_content_unit_of_measure = objGoodsInfo.GoodsRegist.lithium_battery_energy_content_unit_of_measure
                lithium_battery_weight_unit_of_measure = objGoodsInfo.GoodsRegist.lithium_battery_weight_unit_of_measure
                battery_weight_unit_of_measure = objGoodsInfo.GoodsRegist.battery_weight_unit_of_measure

            Else
                ' Past the end: every hazard field is reset to False or an empty string, so values
                ' from the last shown record do not carry over to a new entry.
                InitScreen(True)

                batteries_required = False
                are_batteries_included = False
                battery_cell_composition = ""
                battery_type = ""
                number_of_batteries = ""
                battery_weight = ""
                number_of_lithium_ion_cells = ""
                number_of_lithium_metal_cells = ""
                lithium_battery_packaging = ""
                lithium_battery_energy_content = ""
                lithium_battery_weight = ""

                supplier_declared_dg_hz_regulation = ""
                hazmat_united_nations_regulatory_id = ""
                safety_data_sheet_url = ""
                item_weight = ""
                item_volume = ""
                flash_point = ""
                ghs_classification_class = ""
                item_weight_unit_of_measure = ""
                item_volume_unit_of_measure = ""
                lithium_battery_energy_content_unit_of_measure = ""
                lithium_battery_weight_unit_of_measure = ""
                battery_weight_unit_of_measure = ""

                ' Focus goes back to the ISBN box, ready for the next code to be entered.
                txtISBN.Focus()
            End If
            Label8.Visible = False
            lblBigProduct.Visible = False
            lblOldMagazine.Visible = False
            ' The record object is released once displayed; from here the controls and the copied
            ' fields are the only state describing it.
            objGoodsInfo = Nothing
            btnDispChange()
            ' Saving is re-enabled after any navigation, whether a record was found or not.
            btnSave.Enabled = True
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Try
            objGoodsInfo = objcolGoods.previousGoods
            ' Same steps as the found branch of btnNext_Click: display the record, then copy its
            ' hazard attributes into the form-level fields.
            DispData(objGoodsInfo)

            batteries_required = objGoodsInfo.GoodsRegist.batteries_required
            are_batteries_included = objGoodsInfo.GoodsRegist.are_batteries_included
            battery_cell_composition = objGoodsInfo.GoodsRegist.battery_cell_composition
            battery_type = objGoodsInfo.GoodsRegist.battery_type
            number_of_batteries = objGoodsInfo.GoodsRegist.number_of_batteries
            battery_weight = objGoodsInfo.GoodsRegist.battery_weight
            number_of_lithium_ion_cells = objGoodsInfo.GoodsRegist.number_of_lithium_ion_cells
            number_of_lithium_metal_cells = objGoodsInfo.GoodsRegist.number_of_lithium_metal_cells
            lithium_battery_packaging = objGoodsInfo.GoodsRegist.lithium_battery_packaging
            lithium_battery_energy_content = objGoodsInfo.GoodsRegist.lithium_battery_energy_content
            lithium_battery_weight = objGoodsInfo.GoodsRegist.lithium_battery_weight

            supplier_declared_dg_hz_regulation = objGoodsInfo.GoodsRegist.supplier_declared_dg_hz_regulation
            hazmat_united_nations_regulatory_id = objGoodsInfo.GoodsRegist.hazmat_united_nations_regulatory_id
            safety_data_sheet_url = objGoodsInfo.GoodsRegist.safety_data_sheet_url
            item_weight = objGoodsInfo.GoodsRegist.item_weight
            item_volume = objGoodsInfo.GoodsRegist.item_volume
            flash_point = objGoodsInfo.GoodsRegist.flash_point
            ghs_classification_class = objGoodsInfo.GoodsRegist.ghs_classification_class
            item_weight_unit_of_measure = objGoodsInfo.GoodsRegist.item_weight_unit_of_measure
            item_volume_unit_of_measure = objGoodsInfo.GoodsRegist.item_volume_unit_of_measure
            lithium_battery_energy_content_unit_of_measure = objGoodsInfo.GoodsRegist.lithium_battery_energy_content_unit_of_measure
            lithium_battery_weight_unit_of_measure = objGoodsInfo.GoodsRegist.lithium_battery_weight_unit_of_measure
            battery_weight_unit_of_measure = objGoodsInfo.GoodsRegist.battery_weight_unit_of_measure

            Label8.Visible = False
            lblBigProduct.Visible = False
            lblOldMagazine.Visible = False
            objGoodsInfo = Nothing
            btnDispChange()
            btnSave.Enabled = True
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

	Private Sub btnBatchExhibit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBatchExhibit.Click
		' An empty queue stops here with a notice, before the wait cursor is set.
		If objcolGoods.Count = 0 Then
			MessageBox.Show("出品するデータがありません。", "出品通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Exit Sub
        End If
		Me.Cursor = Cursors.WaitCursor
		Try
			Dim objGI1, objGI2 As GoodsInfo
			' Every record is compared with every other one. The same ASIN under two different
			' titles aborts the whole upload before any confirmation. For example, SKU A and SKU B
			' both with ASIN X but titles T1 and T2 produce a message naming both, and nothing is
			' sent. Comparing a record with itself never triggers, because its title matches.
			For lngIndex1 As Integer = 0 To objcolGoods.MaxRecNo - 1
				objGI1 = objcolGoods.GetGoodsInfo(lngIndex1)
				If Not objGI1 Is Nothing Then
					' With a single record there is no pair to compare, so the inner loop is
					' skipped.
					If objcolGoods.Count > 1 Then
						For lngIndex2 As Integer = 1 To objcolGoods.MaxRecNo
							objGI2 = objcolGoods.GetGoodsInfo(lngIndex2)
							If Not objGI2 Is Nothing Then
								If objGI1.GoodsRegist.ProductId = objGI2.GoodsRegist.ProductId Then
									If objGI1.GoodsOutline.Title <> objGI2.GoodsOutline.Title Then
										MessageBox.Show("同じASINで異なるタイトルの商品が検出されました。" & vbCrLf & "SKU:" & objGI1.GoodsRegist.SKU & " ASIN:" & objGI1.GoodsRegist.ProductId & " 「" & objGI1.GoodsOutline.Title & "」" & vbCrLf & "SKU:" & objGI2.GoodsRegist.SKU & " ASIN:" & objGI2.GoodsRegist.ProductId & " 「" & objGI2.GoodsOutline.Title & "」" & vbCrLf & "ご確認の上、どちらかを修正するか、削除して再登録してください。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)
										' Leaving here still runs the Finally block, so the cursor
										' is restored.
										Exit Sub
									End If
								End If
							End If
						Next
					End If
				End If
            Next
            ' The count shown to the user is MaxRecNo + 1. Nothing is uploaded unless the user
            ' answers Yes.
            If MessageBox.Show("【" & CStr(objcolGoods.MaxRecNo + 1) & "】件のデータが、アマゾンにアップロードされます。", "確認メッセージ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
				' True selects the upload path. btnSymerenSave_Click calls the same method with
				' False.
				objcolGoods.exhibit(Me, True, isFBA)
				MessageBox.Show("アマゾンへのアップロードが完了しました。", "完了通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If isFBA Then
                    RaiseEvent Message(CStr(objcolGoods.MaxRecNo + 1) & "件の出品データ(FBA)をアップロードしました。")
                Else
                    RaiseEvent Message(CStr(objcolGoods.MaxRecNo + 1) & "件の出品データをアップロードしました。")
				End If
                ' After success the screen is reset and a fresh collection replaces the old one,
                ' so uploaded records cannot be sent a second time.
                InitScreen(True)
                objcolGoods = New DataBase.dbGoodsInfoCol
				btnDispChange()
			End If
		Catch apEx As ApplicationException
			MsgBox(apEx.ToString)
            UtilSymeren.ErrorLog(apEx.ToString, False)
        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox("アップロードにてエラーが発生しました。" & vbCrLf & "アマゾンのウェブサービスにて不具合が発生している可能性があります。時間をあけてから再度アップロードを行ってください。" & vbCrLf & "システムメッセージ【" & ex.ToString & "】")
        Finally
            ' Restores the cursor on every path: success, cancel, early exit or exception.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

' ========================================================================
' 概要：せど楽に出品データを登録する
' ------------------------------------------------------------------------
' 作成：2009/02/21
' ========================================================================
    Private Sub btnSymerenSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSymerenSave.Click
        ' Same empty-queue guard as the batch upload, but it runs before the wait cursor is set.
        If objcolGoods.Count = 0 Then
            MsgBox("登録するデータがありません。")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The default button is No (Button2), so pressing Enter by accident does not register
            ' anything.
            If MessageBox.Show("これは、Amazonに手動で直接アップロードした場合に、せど楽にのみ登録するボタンです。" & vbCrLf & "手動アップロードした場合は「はい」を、そうでない場合は「いいえ」を押してください。" & vbCrLf & "「はい」を押すとせど楽に登録します。", "確認メッセージ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' False registers the queue without uploading it.
                objcolGoods.exhibit(Me, False, isFBA)
                MsgBox("せど楽への登録が完了しました。")
                RaiseEvent Message(CStr(objcolGoods.MaxRecNo + 1) & "件のデータをせど楽に保存しました。")
                ' Same reset as after a batch upload: the saved records are dropped from the form.
                InitScreen(True)
                objcolGoods = New Symeren.DataBase.dbGoodsInfoCol
                btnDispChange()
            End If
        Catch apEx As ApplicationException
            MsgBox(apEx.ToString)
            UtilSymeren.ErrorLog(apEx.ToString, False)
        Catch ex As Exception
            MsgBox("アップロードにてエラーが発生しました。" & vbCrLf & "アマゾンのウェブサービスにて不具合が発生している可能性があります。時間をあけてから再度アップロードを行ってください。" & vbCrLf & "システムメッセージ【" & ex.ToString & "】")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub txtISBN_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtISBN.KeyDown
        ' Enter in the ISBN box runs the search directly, passing the key event arguments as plain
        ' EventArgs.
        If e.KeyCode = Keys.Enter Then
            btnSearch_Click(sender, e)
        End If
    End Sub

    Private Sub txtComment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.TextChanged
        ' Runs on every change, so each keystroke past 666 characters shows the message again. The
        ' text itself is not shortened.
        If txtComment.Text.Length > 666 Then
            MsgBox("コメント入力の長さが６６６文字を超えています。")
            txtComment.Focus()
        End If
    End Sub

    Private Sub btnEnvirionment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnvirionment.Click
        Try
            ' An existing settings window is reused: restored if minimized, moved to the top-left
            ' corner and focused. Otherwise a new instance is shown modally.
            If frmMain.KakusyuSetteiFBA IsNot Nothing Then
                If frmMain.KakusyuSetteiFBA.WindowState = FormWindowState.Minimized Then
                    frmMain.KakusyuSetteiFBA.WindowState = FormWindowState.Normal
                End If
                frmMain.KakusyuSetteiFBA.StartPosition = FormStartPosition.Manual
                frmMain.KakusyuSetteiFBA.DesktopLocation = New Point(0, 0)
                frmMain.KakusyuSetteiFBA.Focus()
            Else
                Dim objfrm As New frmKakusyuSetteiFBA
                objfrm.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            ' Runs even after an error: the checkboxes are reread from Parameters and the screen
            ' is reinitialized, so settings changed in the dialog take effect here.
            chkCvs.Checked = Parameters.isNotCVS
            chkCod.Checked = Parameters.isNotCOD

            InitScreen(False)

        End Try
    End Sub

    Private Sub btnAmazon3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAmazon3.Click
        Try
            Dim strUrl As String
            ' Opens the profitability calculator page in the default browser through the shell.
            If txtASIN.Text <> "" Then
                strUrl = "https://sellercentral-japan.amazon.com/fba/profitabilitycalculator/index?lang=ja_JP"
            Else
                strUrl = "https://sellercentral.amazon.co.jp/gp/fbacalc/fba-calculator.html"
                strUrl = "https://sellercentral-japan.amazon.com/fba/profitabilitycalculator/index?lang=ja_JP"
            End If
            System.Diagnostics.Process.Start(strUrl)
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnAmazon_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAmazon2.Click
        Try
            Dim strUrl As String
            If txtASIN.Text <> "" Then
                ' The ASIN is placed both in the path and as the creativeASIN parameter. An empty
                ' ASIN box opens the site's top page.
                strUrl = "https://www.amazon.co.jp/gp/product/" & txtASIN.Text & "/ref=as_li_tf_tl?ie=UTF8" & _
                        "&tag=YOUR_ASSOCIATE_TAG&linkCode=as2&camp=247&creative=1211&creativeASIN=" & txtASIN.Text
            Else
                strUrl = "https://www.amazon.co.jp"
            End If
            System.Diagnostics.Process.Start(strUrl)
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnAmazon_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAmazon.Click
        Try
            Dim strUrl As String
            If txtASIN.Text <> "" Then
                ' Opens the offer listing for the ASIN with the used condition selected.
                strUrl = "https://www.amazon.co.jp/dp/" & txtASIN.Text & "/ref=olp-opf-redir?aod=1&ie=UTF8&condition=used"
            Else
                strUrl = "https://www.amazon.co.jp"
            End If
            System.Diagnostics.Process.Start(strUrl)
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub cmbChange_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbChange.KeyDown
        ' Digits 1 and 2 on either the number row or the numeric pad pick the first or second
        ' entry. KeyValue is the integer key code, so comparing it with Keys.D1 matches the
        ' number-row key.
        If e.KeyCode = Keys.NumPad1 Or e.KeyValue = System.Windows.Forms.Keys.D1 Then
            cmbChange.SelectedIndex = 0
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad2 Or e.KeyValue = System.Windows.Forms.Keys.D2 Then
            cmbChange.SelectedIndex = 1
            Exit Sub
        End If
    End Sub

    Private Sub cmbCondition_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbCondition.KeyDown
        ' Keys 1 to 9 map to indexes 0 to 8 and key 0 maps to index 9, following the order of the
        ' number row. Other keys leave the selection unchanged.
        If e.KeyCode = Keys.NumPad1 Or e.KeyValue = System.Windows.Forms.Keys.D1 Then
            cmbCondition.SelectedIndex = 0
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad2 Or e.KeyValue = System.Windows.Forms.Keys.D2 Then
            cmbCondition.SelectedIndex = 1
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad3 Or e.KeyValue = System.Windows.Forms.Keys.D3 Then
            cmbCondition.SelectedIndex = 2
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad4 Or e.KeyValue = System.Windows.Forms.Keys.D4 Then
            cmbCondition.SelectedIndex = 3
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad5 Or e.KeyValue = System.Windows.Forms.Keys.D5 Then
            cmbCondition.SelectedIndex = 4
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad6 Or e.KeyValue = System.Windows.Forms.Keys.D6 Then
            cmbCondition.SelectedIndex = 5
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad7 Or e.KeyValue = System.Windows.Forms.Keys.D7 Then
            cmbCondition.SelectedIndex = 6
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad8 Or e.KeyValue = System.Windows.Forms.Keys.D8 Then
            cmbCondition.SelectedIndex = 7
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad9 Or e.KeyValue = System.Windows.Forms.Keys.D9 Then
            cmbCondition.SelectedIndex = 8
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad0 Or e.KeyValue = System.Windows.Forms.Keys.D0 Then
            cmbCondition.SelectedIndex = 9
            Exit Sub
        End If
    End Sub

    Private Sub cmbOverSeaDeliv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbOverSeaDeliv.KeyDown
        ' Keys 1 to 4 select indexes 0 to 3.
        If e.KeyCode = Keys.NumPad1 Or e.KeyValue = System.Windows.Forms.Keys.D1 Then
            cmbOverSeaDeliv.SelectedIndex = 0
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad2 Or e.KeyValue = System.Windows.Forms.Keys.D2 Then
            cmbOverSeaDeliv.SelectedIndex = 1
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad3 Or e.KeyValue = System.Windows.Forms.Keys.D3 Then
            cmbOverSeaDeliv.SelectedIndex = 2
            Exit Sub
        End If
        If e.KeyCode = Keys.NumPad4 Or e.KeyValue = System.Windows.Forms.Keys.D4 Then
            cmbOverSeaDeliv.SelectedIndex = 3
            Exit Sub
        End If
    End Sub

    Private Sub cmbTimeOut_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTimeOut.SelectedIndexChanged
        ' The selected item is converted with CInt, so the combo items must be numeric text.
        TimeOut = CInt(cmbTimeOut.SelectedItem)
		Parameters.TimeOut = TimeOut
    End Sub

	''' <summary>
	''' Builds a shipping-time label from the publication date and the handling hours of the seller
	''' flagged isAmazon. If no such seller exists, the label is always the out-of-stock text.
	''' </summary>
	Private Function CreateHasouMoji(ByVal cGI As GoodsInfo, ByVal strPublicationDate As String) As String
		Dim cDtePublication As Date, cDteToday As Date, isAmazonSet As Boolean = False
		Dim intMin%, intMax%
		' The date string is wrapped in # signs, so CDate parses it as a date literal.
		cDtePublication = CDate("#" & strPublicationDate & "#")
		cDteToday = Now
		intMin = 0
		intMax = 0
		' If more than one entry is flagged isAmazon, the last one's hours are used.
		For Each cOS As OtherSeller In cGI.GoodsOtherSeller.OtherSellers
			If cOS.isAmazon Then
				isAmazonSet = True
				intMin = cOS.MinimumHours
				intMax = cOS.MaximumHours
			End If
		Next

		If isAmazonSet Then
			' 発売日未来なら発売日前の商品です
			If DateDiff(DateInterval.Day, cDteToday, cDtePublication) >= 0 Then '発売日が本日を含む未来でも発売日前の商品と表示
				CreateHasouMoji = "発売日前の商品です"
			Else
                ' The bands test the minimum hours only. For example, intMin 30 fails the first
                ' test and passes the second, giving the two-to-three-day label.
                If intMin <= 24 Then
					CreateHasouMoji = "通常24時間以内に発送"
				ElseIf intMin <= 48 Then
					CreateHasouMoji = "通常2～3日以内に発送"
				ElseIf intMin <= 96 Then
					CreateHasouMoji = "通常4～5日以内に発送"
				ElseIf intMin <= 120 Then
					CreateHasouMoji = "通常5～14日以内に発送"
				ElseIf intMin <= 168 Then
					CreateHasouMoji = "通常1～3週間以内に発送"
				ElseIf intMin < 336 And intMax <> 336 Then
					CreateHasouMoji = "通常"
					CreateHasouMoji = CreateHasouMoji & Format(CInt(intMin / 24), "d")
					CreateHasouMoji = CreateHasouMoji & "～"
					CreateHasouMoji = CreateHasouMoji & Format(CInt(intMax / 24), "d")
					CreateHasouMoji = CreateHasouMoji & "日以内に発送"
				ElseIf intMin = 336 And intMax = 336 Then
					CreateHasouMoji = "一時的に在庫切れ; 入荷時期は未定です"
				Else
					CreateHasouMoji = "現在、在庫切れです"
				End If
			End If
		Else
			CreateHasouMoji = "現在、在庫切れです"
		End If
	End Function

	Private Sub btnGoPriceCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			Dim strUrl As String
			' An empty ISBN box opens the site root. Otherwise the ASIN box text is appended as
			' the code parameter.
			If txtISBN.Text.Trim = "" Then
				strUrl = "http://so-bank.jp"
			Else
				strUrl = "http://so-bank.jp/detail/?code=" & txtASIN.Text.Trim
			End If
			System.Diagnostics.Process.Start(strUrl)
		Catch ex As Exception
			MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnDangerous_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDangerous.Click
        ' A new dialog is created each time. WhereFrom tells it which form opened it, and
        ' WhereFrom is cleared and the dialog disposed after it closes.
        DangerousFrm = New frmDangerous
        DangerousFrm.WhereFrom = "frmSyuppin"
        DangerousFrm.ShowDialog()
        DangerousFrm.WhereFrom = ""
        DangerousFrm.Dispose()
        ' Either battery flag sets isHaveDangerousData to True. This handler never sets it back to
        ' False.
        If batteries_required = True Or are_batteries_included = True Then
            isHaveDangerousData = True
        End If
    End Sub

    Private Sub txtHighPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHighPrice.TextChanged
        HighPriceOnlyCheck()
    End Sub
    Private Sub txtLowPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLowPrice.TextChanged
        HighPriceOnlyCheck()
    End Sub
    Private Sub HighPriceOnlyCheck()
        ' Highlights the low-price box when a high price is given without a low one. For example,
        ' high "5000" with low "" or "0" turns it pink; any nonzero low price turns it white
        ' again.
        If txtHighPrice.Text <> "" And txtHighPrice.Text <> "0" And (txtLowPrice.Text = "" Or txtLowPrice.Text = "0") Then
            txtLowPrice.BackColor = Color.LightPink
        Else
            txtLowPrice.BackColor = Color.White
        End If
    End Sub

    Private Sub btnGoAmashow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGoDeltaTracer.Click
        Try
            Dim strUrl As String
            ' An empty ISBN box opens the item-detail path without a code. Otherwise the trimmed
            ' ASIN is appended to that path.
            If txtISBN.Text.Trim = "" Then
                strUrl = "https://delta-tracer.com/item/detail/jp/"
            Else
                strUrl = "https://delta-tracer.com/item/detail/jp/" & txtASIN.Text.Trim
            End If
            System.Diagnostics.Process.Start(strUrl)
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub cmbShipGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbShipGroup.SelectedIndexChanged

    End Sub

    Private Sub txtPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrice.TextChanged

    End Sub


#Region "フォームを閉じた時や画面を初期化する時にスレッドを中断し、インスタンスもきれいにする"

    Private Sub frmSyuppin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Sets a flag that other code can check once the form starts closing.
        isFormClosing = True
    End Sub


#End Region

#Region "デリゲートの定義"
    ''' <summary>
    ''' The signature takes the ComboBox to be updated, which is the shape a method needs to be
    ''' passed to Control.Invoke.
    ''' </summary>
    Public Delegate Sub setItemCallBack(ByVal Combo As System.Windows.Forms.ComboBox)

#End Region


End Class
End Namespace
