' The save handler checks the price fields on the screen and fills a GoodsRegist record from the
' screen and from the form-level battery and hazard fields. It then adds the record to the shared
' objcolGoods collection and writes its SKU to the TempSKU table. The other handlers paste preset
' text into the comment box, clear the collection, and stop the background thread named sercher
' when asked. Closing the form stops that thread, empties GoodsInfo, asks whether to keep or drop
' pending items, and stores the preset texts. The order inside a save matters: SaveSKU runs before
' any field is filled, and addTempSKU runs before objGoodsRegist is released.
Imports System
Imports System.Threading
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports Symeren.UtilSymeren
Imports Newtonsoft.Json
Imports Symeren.DataBase

Namespace Symeren
Partial Public Class frmSyuppin
    Inherits System.Windows.Forms.Form

#Region "メンバー宣言"

#End Region

#Region "イベント"
    '============================================================
    ' 書き込みボタン押下処理
    '============================================================
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' These stay 0 when their box is empty, so an empty low or high limit takes no part in the
        ' range check below.
        Dim Price As Integer
        Dim LowPrice As Integer
        Dim HighPrice As Integer

        Try

            ' An empty title means no search has filled the screen, so the save stops before
            ' anything is validated.
            If txtTitle.Text.Trim = "" Then
                MsgBox("「検索」ボタンを押してから、保存(F12)してください。")
                txtASIN.Focus()
                Exit Sub
            End If

            ' The entry counts as new when the position is past the last record or unset. For
            ' example, with MaxRecNo 2 and CurrentPos 3, isNew is True; with CurrentPos 1 it is
            ' False.
            Dim isNew As Boolean = objcolGoods.CurrentPos > objcolGoods.MaxRecNo Or objcolGoods.CurrentPos = -1

            ' 単価チェック
            If txtPrice.Text.Trim() = String.Empty Then
                MsgBox("販売価格が未入力です。必ず入力して下さい。")
                txtPrice.Focus()
                Exit Sub
            ElseIf IsNumeric(txtPrice.Text.Trim) = False Then
                MsgBox("販売価格は数値で入力して下さい。")
                txtPrice.Focus()
                Exit Sub
            ElseIf (txtLowPrice.Text.Trim <> String.Empty AndAlso IsNumeric(txtLowPrice.Text.Trim) = False) Or _
             (txtHighPrice.Text.Trim <> String.Empty AndAlso IsNumeric(txtHighPrice.Text.Trim) = False) Then
                MsgBox("価格最適化下限価格、価格最適化上限価格は数値で入力して下さい。")
                txtLowPrice.Focus()
                Exit Sub
            ElseIf txtPrice.Text.Trim <> String.Empty Then
                Price = CType(txtPrice.Text.Trim, Integer)
            End If

            '価格最適化上限下限価格を計算する
            If txtLowPrice.Text.Trim <> String.Empty Then
                LowPrice = CType(txtLowPrice.Text.Trim, Integer)
            End If
            If txtHighPrice.Text.Trim <> String.Empty Then
                HighPrice = CType(txtHighPrice.Text.Trim, Integer)
            End If
            '価格最適化上限下限価格のチェック
            If LowPrice > Price Or HighPrice < Price And HighPrice > 0 Then
                MsgBox("販売価格は、価格最適化下限価格以上、価格最適化上限価格以下で入力して下さい。")
                txtPrice.Focus()
                Exit Sub
            End If

            ' An empty purchase price fails IsNumeric, so the purchase price is required. The
            ' shipping fee may be empty but must be numeric if given.
            If IsNumeric(txtBuyPrice.Text.Trim) = False Then
                MsgBox("仕入金額が未入力です。必ず入力して下さい。")
                txtBuyPrice.Focus()
                Exit Sub
            ElseIf txtShippingPrice.Text.Trim <> String.Empty AndAlso IsNumeric(txtShippingPrice.Text.Trim) = False Then
                MsgBox("配送料は数値で入力して下さい。")
                txtShippingPrice.Focus()
                Exit Sub
            End If

            ' An edit reuses the GoodsRegist object already held at the current position, so the
            ' assignments below change that object directly.
            If isNew = True Then
                objGoodsRegist = New GoodsRegist
            Else
                objGoodsInfo = objcolGoods.GetGoodsInfo(objcolGoods.CurrentPos)
                objGoodsRegist = objGoodsInfo.GoodsRegist
                objGoodsOutLine = objGoodsInfo.GoodsOutline
                objGoodsOtherSeller = objGoodsInfo.GoodsOtherSeller
            End If

            'SKUの登録状態がゼロでなければDBに登録する。
            If SaveSKU(isNew) = False Then
                Exit Sub
            End If

            With objGoodsRegist

                ' 商品情報を登録変数に格納する
                .ProductId = txtASIN.Text.Trim()
                .ExhibitPrice = CType(txtPrice.Text.Trim, Integer)  '単価
                .SKU = txtSKU.Text.Trim()   'SKU

                ' An empty or non-numeric stock count falls back to 1. The FBA count below follows
                ' the same rule.
                If txtMyTotal.Text.Trim = String.Empty Or IsNumeric(txtMyTotal.Text.Trim) = False Then
                    .MyTotal = 1
                Else
                    .MyTotal = CType(txtMyTotal.Text, Integer)
                End If

                If txtMyTotalFBA.Text.Trim = String.Empty Or IsNumeric(txtMyTotalFBA.Text.Trim) = False Then
                    .MyTotalFBA = 1
                Else
                    .MyTotalFBA = CType(txtMyTotalFBA.Text, Integer)
                End If

                '状態
                .Condition = CType(CType(cmbCondition.SelectedItem, String).Split(" "c)(0), Integer)
                .Comment = txtComment.Text.Replace(vbCrLf, "").Replace(vbTab, "")   'コメント
                If txtBuyPrice.Text = String.Empty Then '仕入金額
                    .PurchasePrice = 0
                Else
                    .PurchasePrice = CType(txtBuyPrice.Text, Integer)
                End If

                ' The combo text must match one of these full-width strings exactly. Any other
                ' text leaves AbroadShipping at its previous value.
                Select Case cmbOverSeaDeliv.Text
                    Case "１１　国内発送のみ配送可"
                        .AbroadShipping = 11
                    Case "１２　アジア全域に配送可"
                        .AbroadShipping = 12
                    Case "１３　アジア、北米、ヨーロッパ全域に配送可"
                        .AbroadShipping = 13
                    Case "１４　海外全域に配送可"
                        .AbroadShipping = 14
                End Select
                .CurrentPrice = CType(txtPrice.Text.Trim, Integer)
                ' An empty sales rank is stored as -1.
                If txtSalesRank.Text = String.Empty Then
                    .ExhibitRanking = -1
                Else
                    .ExhibitRanking = CType(txtSalesRank.Text, Integer) '販売ランク

                End If
                ' This box is converted without a check, so an empty or non-numeric value throws
                ' into the Catch after the record has been partly filled.
                .ExhibitQuantity = CType(txtTotalUsed.Text, Integer)
                .ExhibitDate = Now
                .ProuctIdType = 1
                Select Case cmbChange.Text
                    Case "１．する"
                        .NotPriceChange = False
                    Case "２．しない"
                        .NotPriceChange = True
                End Select
                ' The price-update timestamp is reset to a fixed literal date on every save.
                .PriceUpDate = #1/1/2000#
                ' IIf returns the trimmed text or 0 as Object, and the assignment converts it.
                ' Both limits were already checked as numeric above.
                .HighPrice = IIf(txtHighPrice.Text.Trim <> String.Empty, txtHighPrice.Text.Trim, 0)
                .LowPrice = IIf(txtLowPrice.Text.Trim <> String.Empty, txtLowPrice.Text.Trim, 0)
                .Quantity = numQuantity.Value
                ' Media is set only for FBA. Otherwise a reused record keeps the value it had
                ' before.
                If isFBA Then
                    .Media = "FBA"
                End If

                ' 出品番号を登録する
                .addYobi("Category", txtCategory.Text.Trim())
                .addYobi("ShippingPrice", txtShippingPrice.Text.Trim())
                .addYobi("isNotCvs", IIf(chkCvs.Checked = True, 1, 0))
                .addYobi("isNotCod", IIf(chkCod.Checked = True, 1, 0))
                .addYobi("ShipGroup", cmbShipGroup.Text.Trim())
                .ShipGroup = cmbShipGroup.Text.Trim()
                ' The battery and hazard values come from form-level fields rather than controls.
                ' They are cleared after the save so the next item does not inherit them.
                .batteries_required = batteries_required
                .are_batteries_included = are_batteries_included
                .battery_cell_composition = battery_cell_composition
                .battery_type = battery_type
                .number_of_batteries = number_of_batteries
                .battery_weight = battery_weight
                .number_of_lithium_ion_cells = number_of_lithium_ion_cells
                .number_of_lithium_metal_cells = number_of_lithium_metal_cells
                .lithium_battery_packaging = lithium_battery_packaging
                .lithium_battery_energy_content = lithium_battery_energy_content
                .lithium_battery_weight = lithium_battery_weight
                .supplier_declared_dg_hz_regulation = supplier_declared_dg_hz_regulation
                .hazmat_united_nations_regulatory_id = hazmat_united_nations_regulatory_id
                .safety_data_sheet_url = safety_data_sheet_url
                .item_weight = item_weight
                .item_volume = item_volume
                .flash_point = flash_point
                .ghs_classification_class = ghs_classification_class
                .item_weight_unit_of_measure = item_weight_unit_of_measure
                .item_volume_unit_of_measure = item_volume_unit_of_measure
                .lithium_battery_energy_content_unit_of_measure = lithium_battery_energy_content_unit_of_measure
                .lithium_battery_weight_unit_of_measure = lithium_battery_weight_unit_of_measure
                .battery_weight_unit_of_measure = battery_weight_unit_of_measure

            End With

            ' A new entry wraps the current outline and other-seller objects with the filled
            ' record, is added to the collection, and the screen is reset. An edit builds a fresh
            ' GoodsInfo around the outline and other-seller objects of the existing entry and adds
            ' it.
            If isNew Then
                objGoodsInfo = New GoodsInfo(objGoodsOutLine, objGoodsOtherSeller, objGoodsRegist)
                objcolGoods.Add(objGoodsInfo)

                ' addTempSKU must run while objGoodsRegist is still set, because the inserted row
                ' uses that object's hash code. The field is set to Nothing right after.
                addTempSKU(txtSKU.Text.Trim())

                InitScreen(True)
            Else
                objGoodsInfo = New GoodsInfo(objGoodsInfo.GoodsOutline, objGoodsInfo.GoodsOtherSeller, objGoodsRegist)
                addTempSKU(txtSKU.Text.Trim())
                objcolGoods.Add(objGoodsInfo)
            End If
            btnDispChange()

            ' Releasing the record and blanking every battery and hazard field prepares the form
            ' for the next item.
            objGoodsRegist = Nothing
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

            ' Positions are stored from 0, so one is added to show a count that starts at 1. For
            ' example, CurrentPos 0 and MaxRecNo 2 shows 1/3.
            lblProcCont.Text = "処理件数：" & objcolGoods.CurrentPos + 1 & "/" & objcolGoods.MaxRecNo + 1
            txtISBN.Focus()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' The row links the SKU to the value from getPassword and to the record's hash code. Single
    ''' quotes are doubled so that text can sit inside a SQL string literal.
    ''' </summary>
    Private Sub addTempSKU(ByVal SKU As String)
        Dim sqlSKU As String
        sqlSKU = Replace(txtSKU.Text.Trim, "'", "''", 1, -1, CompareMethod.Text)
        WriteDB("Insert Into TempSKU ([PCID], [SKU], [Hash]) Values ('" & Replace(getPassword(), "'", "''") & "','" & sqlSKU & "'," & objGoodsRegist.GetHashCode & ")")
    End Sub

    ''' <summary>
    ''' Next is enabled while the position is within the stored records. Past the end, which is a
    ''' new entry, Next is disabled and the SKU box is made editable. For example, MaxRecNo 2 with
    ''' CurrentPos 3 disables Next. Prev is disabled at position 0 or -1.
    ''' </summary>
    Private Sub btnDispChange()
        With objcolGoods
            If .MaxRecNo = -1 Then
                btnNext.Enabled = False
            ElseIf .MaxRecNo >= .CurrentPos Then
                btnNext.Enabled = True
            Else
                btnNext.Enabled = False
                txtSKU.Enabled = True
            End If

            If .CurrentPos = -1 Or .CurrentPos = 0 Then
                btnPrev.Enabled = False
            Else
                btnPrev.Enabled = True
            End If
        End With

        lblProcCont.Text = "処理件数：" & objcolGoods.CurrentPos + 1 & "/" & objcolGoods.MaxRecNo + 1
    End Sub

    ''' <summary>
    ''' When the comment box has focus, the preset text is inserted at the caret. Otherwise it is
    ''' appended to the end.
    ''' </summary>
    Private Sub btnHelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp1.Click
        Try
            If txtComment.Focused Then
                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp1.Text)
            Else
                txtComment.Text += txtHelp1.Text
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' The preset text is always appended to the end of the comment box, and btnHelp3 through
    ''' btnHelp10 work the same way.
    ''' </summary>
    Private Sub btnHelp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp2.Click
        Try
            txtComment.Text += txtHelp2.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp3.Click
        Try
            txtComment.Text += txtHelp3.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp4.Click
        Try
            txtComment.Text += txtHelp4.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp5.Click
        Try
            txtComment.Text += txtHelp5.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp6.Click
        Try
            txtComment.Text += txtHelp6.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp7.Click
        Try
            txtComment.Text += txtHelp7.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp8.Click
        Try
            txtComment.Text += txtHelp8.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp9.Click
        Try
            txtComment.Text += txtHelp9.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnHelp10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp10.Click
        Try
            txtComment.Text += txtHelp10.Text

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' A running search thread is aborted first so it cannot write into the screen while the
    ''' collection is being cleared.
    ''' </summary>
    Private Sub btnCls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCls.Click
        Try
            If Not sercher Is Nothing AndAlso sercher.IsAlive = True Then
                sercher.Abort()
            End If

            ' Clear returns a GoodsInfo that is shown if it is not Nothing. The screen is then
            ' re-initialised in either case.
            objGoodsInfo = objcolGoods.Clear

            If IsNothing(objGoodsInfo) = False Then
                DispData(objGoodsInfo)
            Else
                InitScreen(True)
                txtISBN.Focus()
            End If

            objGoodsInfo = Nothing
            btnDispChange()
            InitScreen(True)
            txtISBN.Focus()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' The search thread is aborted and joined. The loop then polls every 100 ms, pumping messages,
    ''' until the thread reports that it is no longer alive.
    ''' </summary>
    Private Sub frmSyuppin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim Ret As DialogResult
        Dim strMsg As String
        Try
            If Not sercher Is Nothing Then
                sercher.Abort()
                sercher.Join()

                While True
                    If sercher.IsAlive = False Then
                        Exit While
                    End If
                    Thread.Sleep(100)
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception
            ErrorLog("非同期の検索処理終了中に例外発生 ex: " & ex.Message, True)
        End Try

        ' The GoodsInfo table is emptied on every close, whatever the answer to the prompt below.
        ' A failure here is only logged.
        Try
            'GoodsInfoをクリアする(キャンセルされた場合のため)
            WriteDB("Delete * From GoodsInfo")
        Catch ex As Exception
            ErrorLog("GoodsInfoテーブル削除で例外発生 ex: " & ex.Message, True)
        End Try


        ' The prompt appears only when items are pending. Yes saves the collection, and No deletes
        ' the TempSKU rows tagged with this machine's getPassword value.
        If Not objcolGoods Is Nothing AndAlso objcolGoods.Count > 0 Then
            strMsg = "現在入力されているデータを保存しますか？" + vbNewLine + "保存する場合は「はい」を、削除する場合は「いいえ」を押してください。"
            ' When isHaveDangerousData is set, a warning is added that the hazard-related settings
            ' will not be saved.
            If Not objcolGoods Is Nothing AndAlso objcolGoods.Count > 0 AndAlso isHaveDangerousData = True Then
                strMsg += vbNewLine & vbNewLine & "※危険物関連項目の設定データは保存できません"
            End If
            Ret = MessageBox.Show(strMsg, "確認画面", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            If Ret = Windows.Forms.DialogResult.Yes Then
                objcolGoods.Save()
            Else
                WriteDB("DELETE TempSKU.PCID FROM TempSKU WHERE (((TempSKU.PCID)='" & Replace(getPassword(), "'", "''") & "'))")
            End If
        End If

        ' The collection is released before the preset comments are stored. Clearing
        ' MainFrm.SyuppinFrm drops the main form's reference to this form, and isFormClosing is
        ' reset to False.
        objcolGoods = Nothing
        Call SaveComment()

        MainFrm.SyuppinFrm = Nothing
        isFormClosing = False

    End Sub

#End Region

#Region "メソッド"
    ''' <summary>
    ''' Only non-empty preset boxes overwrite the stored values in Parameters. A box left empty
    ''' keeps the value that was stored before.
    ''' </summary>
    Private Sub SaveComment()
        'コメントを保存
        If txtHelp1.Text <> "" Then
            Parameters.Comment1 = txtHelp1.Text
        End If
        If txtHelp2.Text <> "" Then
            Parameters.Comment2 = txtHelp2.Text
        End If
        If txtHelp3.Text <> "" Then
            Parameters.Comment3 = txtHelp3.Text
        End If
        If txtHelp4.Text <> "" Then
            Parameters.Comment4 = txtHelp4.Text
        End If
        If txtHelp5.Text <> "" Then
            Parameters.Comment5 = txtHelp5.Text
        End If
        If txtHelp6.Text <> "" Then
            Parameters.Comment6 = txtHelp6.Text
        End If
        If txtHelp7.Text <> "" Then
            Parameters.Comment7 = txtHelp7.Text
        End If
        If txtHelp8.Text <> "" Then
            Parameters.Comment8 = txtHelp8.Text
        End If
        If txtHelp9.Text <> "" Then
            Parameters.Comment9 = txtHelp9.Text
        End If
        If txtHelp10.Text <> "" Then
            Parameters.Comment10 = txtHelp10.Text
        End If
    End Sub
#End Region

End Class
End Namespace
