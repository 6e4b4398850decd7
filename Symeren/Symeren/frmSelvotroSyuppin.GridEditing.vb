' Edits the form's grid of items through its input controls. Selecting a grid row copies that
' row's cells into the controls. The save button writes the controls back into the selected item
' through setSGI, and the delete button removes the item from datasource. Tab captions of the form
' "category・condition" drive the category combo, the Amazon condition combo and five helper
' phrases taken from CommentHojoDic. The click, text-changed and key-down handlers share
' nowSelectTextbox, selectionStart and SelectionString, so F1–F5 can insert a phrase at the
' remembered caret. Those three handlers have no Handles clause and act only once attached with
' AddHandler.
Imports System.ComponentModel

Namespace Symeren
Partial Public Class frmSelvotroSyuppin
    Inherits Form

    ''' <summary>
    ''' Syncs the category combo, the condition combo and the F1–F5 phrases with the newly selected
    ''' comment tab, then returns focus to the main input box.
    ''' </summary>
    Private Sub tabComment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabComment.SelectedIndexChanged
        If tabComment.SelectedTab IsNot Nothing Then
            Dim CategoryStr As String = tabComment.SelectedTab.Text.Trim
            ' The caption must contain "・", or index 1 on the next line throws; e.g. "本・Ｕ良" gives
            ' Category "本" and ConditionComment "Ｕ良".
            Dim Category As String = CategoryStr.Split("・")(0)
            Dim ConditionComment As String = CategoryStr.Split("・")(1)
            ' Setting the item raises cmbCategory_SelectedIndexChanged, which fills F1–F5 from the
            ' same key before the lookup below repeats it.
            cmbCategory.SelectedItem = Category

            'タブの文字が変わったのでF1～F5の補助ボタンの内容も変える
            Dim HojoStr1 As String
            ' Each label maps to a combo entry written as "code(label)", e.g. "Ｕ良" to "3(Ｕ良)";
            ' setSGI later keeps only the code before "(". An unlisted label leaves the combo as
            ' it was.
            Select Case ConditionComment
                Case "新品"
                    cmbConditionAmazon.SelectedItem = "11(新品)"
                Case "Ｕほ"
                    cmbConditionAmazon.SelectedItem = "1(Ｕほ)"
                Case "Ｕ非"
                    cmbConditionAmazon.SelectedItem = "2(Ｕ非)"
                Case "Ｕ良"
                    cmbConditionAmazon.SelectedItem = "3(Ｕ良)"
                Case "Ｕ可"
                    cmbConditionAmazon.SelectedItem = "4(Ｕ可)"
                Case "Ｃほ"
                    cmbConditionAmazon.SelectedItem = "5(Ｃほ)"
                Case "Ｃ非"
                    cmbConditionAmazon.SelectedItem = "6(Ｃ非)"
                Case "Ｃ良"
                    cmbConditionAmazon.SelectedItem = "7(Ｃ良)"
                Case "Ｃ可"
                    cmbConditionAmazon.SelectedItem = "8(Ｃ可)"
                Case "再生品"
                    cmbConditionAmazon.SelectedItem = "10(再生品)"
            End Select

            ' The stored value must hold five "~"-separated parts, e.g. "a~b~c~d~e"; with fewer
            ' "~", a later index throws.
            If CommentHojoDic.TryGetValue(Category, HojoStr1) Then
                txtF1.Text = HojoStr1.Split("~")(0)
                txtF2.Text = HojoStr1.Split("~")(1)
                txtF3.Text = HojoStr1.Split("~")(2)
                txtF4.Text = HojoStr1.Split("~")(3)
                txtF5.Text = HojoStr1.Split("~")(4)
            Else
                txtF1.Text = ""
                txtF2.Text = ""
                txtF3.Text = ""
                txtF4.Text = ""
                txtF5.Text = ""
            End If
        Else
            txtF1.Text = ""
            txtF2.Text = ""
            txtF3.Text = ""
            txtF4.Text = ""
            txtF5.Text = ""
        End If
        txtInput.Focus()
    End Sub

    ''' <summary>
    ''' The items' grid (dgvInputData). It is read-only, so Windows raises UserAddedRow for no row. Mono's grid raises it
    ''' when its current cell moves onto the empty last row, and its base method adds a blank item to the list for that row,
    ''' which the grid keeps as an item: that is left out. Without that item the list's position cannot follow the cell onto the
    ''' row, and the grid moves the cell back to the last item row; it is put on the empty last row again.
    ''' </summary>
    Friend Class InputDataGridView
        Inherits DataGridView

        ''' <summary>
        ''' MyBase.OnUserAddedRow is not called, so handlers of the UserAddedRow event are not
        ''' raised by this grid either.
        ''' </summary>
        Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
            ' Column X is kept, so the cell stays in the same column when it moves onto the empty
            ' last row.
            If CurrentCellAddress.Y <> NewRowIndex Then CurrentCell = Rows(NewRowIndex).Cells(CurrentCellAddress.X)
        End Sub
    End Class

    Private Sub dgvInputData_SelectionChanged(sender As Object, e As EventArgs) Handles dgvInputData.SelectionChanged
        ' Mono's SelectedRows leaves out the empty last row, and selecting that row in code leaves the row
        ' selected before it selected too: that one is deselected, as Windows does with MultiSelect off.
        Dim isNewRowSelected As Boolean = dgvInputData.NewRowIndex >= 0 AndAlso dgvInputData.Rows(dgvInputData.NewRowIndex).Selected
        If isNewRowSelected AndAlso dgvInputData.SelectedRows.Count = 1 AndAlso Not dgvInputData.SelectedRows(0).IsNewRow Then dgvInputData.SelectedRows(0).Selected = False
        ' A single selected row whose first cell is non-blank is loaded into the controls; the new
        ' row, or a row with a blank first cell, falls to the init() branch below.
        If dgvInputData.SelectedRows.Count = 1 AndAlso dgvInputData.SelectedRows(0).Cells(0).Value IsNot Nothing AndAlso dgvInputData.SelectedRows(0).Cells(0).Value.ToString.Trim <> "" Then
            btnTuika.Text = "新規"

            ' Grid row index doubles as the index into datasource.List, so rows must stay in list
            ' order.
            Dim sgi As SyuppinGoodsInfo = datasource.List(dgvInputData.SelectedRows(0).Index)
            If sgi.ASIN IsNot Nothing AndAlso sgi.ASIN.Trim.Length > 0 Then
                ' Menu item 2 is hidden only when the item has exactly one product match; when the
                ' ASIN is blank its visibility is left unchanged.
                If sgi.ListMatchRes IsNot Nothing AndAlso sgi.ListMatchRes.Products.Count = 1 Then
                    ContextMenuStrip1.Items(2).Visible = False
                Else
                    ContextMenuStrip1.Items(2).Visible = True
                End If
            End If


            ' Cells are read by position, so the grid's column order must match these indices;
            ' cells 1 and 6–12 must be non-Nothing, since Trim is called on them below.
            Dim dgvr As DataGridViewRow = dgvInputData.SelectedRows(0)
            Dim yuzawaInput As String = dgvr.Cells(0).Value
            Dim SKU As String = dgvr.Cells(1).Value
            Dim Category As String = dgvr.Cells(2).Value
            Dim ConditionComment As String = dgvr.Cells(3).Value
            Dim Condition As String = dgvr.Cells(4).Value
            Dim Commnet As String = dgvr.Cells(5).Value
            Dim Price As String = dgvr.Cells(6).Value
            Dim OptPrice As String = dgvr.Cells(7).Value
            Dim Siire As String = dgvr.Cells(8).Value
            Dim Stock As String = dgvr.Cells(9).Value
            Dim Kagen As String = dgvr.Cells(10).Value
            Dim Jogen As String = dgvr.Cells(11).Value
            Dim HaisouSeigen As String = dgvr.Cells(12).Value
            Dim Kaigai As String = dgvr.Cells(13).Value
            ' A Nothing cell converts to False, leaving the box unchecked.
            chkCvs.Checked = CType(dgvr.Cells(14).Value, Boolean)
            chkCod.Checked = CType(dgvr.Cells(15).Value, Boolean)

            If dgvr.Cells(17).Value IsNot Nothing Then
                Dim Sedora_Title As String = CType(dgvr.Cells(17).Value, String)
                lblTitle.Text = Sedora_Title.Trim()

            End If
            ' Tab keys are "category・condition"; when no tab matches, the current tab stays
            ' selected and receives the comment below.
            If tabComment.TabPages.ContainsKey(Category & "・" & ConditionComment) Then
                tabComment.SelectTab(Category & "・" & ConditionComment)
            End If
            ' Only a TextBox as the tab's first control receives the row's comment.
            If TypeOf (tabComment.SelectedTab.Controls(0)) Is TextBox Then
                tabComment.SelectedTab.Controls(0).Text = Commnet
            End If

            txtInput.Text = yuzawaInput.Trim()
            txtSKU.Text = SKU.Trim()
            cmbCategory.SelectedItem = Category

            cmbConditionAmazon.SelectedItem = Condition
            txtKakaku.Text = Price.Trim()
            cmbSaitekika.SelectedItem = OptPrice.Trim()
            cmbSiire.Text = Siire.Trim()


            ' Non-numeric stock falls back to 1, e.g. "3" gives 3 and "" gives 1; a value outside
            ' numSuryo's Minimum–Maximum range makes NumericUpDown throw.
            If IsNumeric(Stock.Trim) Then
                numSuryo.Value = CType(Stock.Trim, Decimal)
            Else
                numSuryo.Value = 1
            End If
            cmbKagen.Text = Kagen.Trim()
            cmbJogen.Text = Jogen.Trim()
            ' In FBA mode the shipping-price combo is neither loaded here nor read back in setSGI.
            If Not isFBA Then
                cmbHaisou.Text = HaisouSeigen.Trim()
            End If
            ' Codes 11–14 pick entries written as code, a full-width space, then text; setSGI
            ' splits on that space to recover the code. Other values leave the combo unchanged.
            Select Case Kaigai
                Case "11"
                    cmbKaigaiHassou.SelectedItem = "11　国内発送のみ配送可"
                Case "12"
                    cmbKaigaiHassou.SelectedItem = "12　アジア全域に配送可"
                Case "13"
                    cmbKaigaiHassou.SelectedItem = "13　アジア、北米、ヨーロッパ全域に配送可"
                Case "14"
                    cmbKaigaiHassou.SelectedItem = "14　海外全域に配送可"
            End Select

            If sgi.ShipGroup IsNot Nothing Then
                ' Assigning an item that is not in the list does not change SelectedIndex, so it
                ' is reset first to keep the previous row's group from staying shown.
                cmbShipGroup.SelectedIndex = -1
                cmbShipGroup.SelectedItem = sgi.ShipGroup.ToString
            Else
                cmbShipGroup.SelectedIndex = -1
                cmbShipGroup.SelectedItem = ""
            End If


        ElseIf isNewRowSelected OrElse (dgvInputData.SelectedRows.Count = 1 AndAlso dgvInputData.SelectedRows(0).Cells(0).Value Is Nothing) OrElse
            (dgvInputData.SelectedRows.Count = 1 AndAlso dgvInputData.SelectedRows(0).Cells(0).Value IsNot Nothing AndAlso dgvInputData.SelectedRows(0).Cells(0).Value.ToString.Trim = "") Then
            ' The new row, or a row with an empty first cell, hands the controls to init().
            init()
        End If
    End Sub

    ''' <summary>
    ''' Saves the controls into the item of the selected row after the user confirms, then recolours
    ''' that row's key cells according to the duplicate check.
    ''' </summary>
    Private Sub btnHozon_Click(sender As Object, e As EventArgs) Handles btnHozon.Click
        Try
            If dgvInputData.SelectedRows.Count = 1 AndAlso dgvInputData.SelectedRows(0).Cells(0).Value IsNot Nothing AndAlso
            MsgBoxResult.Yes = MsgBox("選択した行のデータを修正しますか", MsgBoxStyle.YesNo, "確認メッセージ") Then

                Dim sgi As SyuppinGoodsInfo = datasource.List(dgvInputData.SelectedRows(0).Index)
                sgi.入力 = txtInput.Text.Trim

                Dim sku As String = txtSKU.Text.Trim()
                ' SaveSKU receives sgi before its SKU fields are overwritten with the new value on
                ' the next two lines.
                SaveSKU(False, sku, sgi)
                sgi.GD.SKU = sku
                sgi.SKU = sku

                If cmbShipGroup.SelectedItem IsNot Nothing Then
                    sgi.ShipGroup = cmbShipGroup.SelectedItem
                    sgi.GD.addYobi("ShipGroup", cmbShipGroup.SelectedItem.Trim)
                    sgi.GD.ShipGroup = cmbShipGroup.SelectedItem
                Else
                    sgi.ShipGroup = ""
                    sgi.GD.ShipGroup = ""
                End If

                ' A price is replaced only when the stored one is numeric and differs;
                ' sgi.PC.Price is kept in step only here, not in setSGI.
                If IsNumeric(sgi.価格) AndAlso sgi.価格 <> txtKakaku.Text Then
                    sgi.価格 = txtKakaku.Text
                    If sgi.PC IsNot Nothing Then sgi.PC.Price = sgi.価格
                End If

                ' setSGI can throw ApplicationException after it has already written some fields;
                ' the Catch then shows the message, and the colouring and reselection are skipped.
                setSGI(sgi)

                ' The condition passes as its code before "(", e.g. "3(Ｕ良)" gives "3". A true
                ' result paints the four cells white on black, and false restores black on white.
                If UtilSymeren.CheckSameAsinCond(sgi.ASIN, sgi.Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ.Split("(")(0), sgi.コメント, isFBA) = True Then
                    sgi.isSameAsinCond = True
                    'DataGridViewを変更
                    dgvInputData.SelectedRows(0).Cells("SKU").Style.BackColor = Color.Black
                    dgvInputData.SelectedRows(0).Cells("SKU").Style.ForeColor = Color.White
                    dgvInputData.SelectedRows(0).Cells("Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ").Style.BackColor = Color.Black
                    dgvInputData.SelectedRows(0).Cells("Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ").Style.ForeColor = Color.White
                    dgvInputData.SelectedRows(0).Cells("ASIN").Style.BackColor = Color.Black
                    dgvInputData.SelectedRows(0).Cells("ASIN").Style.ForeColor = Color.White
                    dgvInputData.SelectedRows(0).Cells("コメント").Style.BackColor = Color.Black
                    dgvInputData.SelectedRows(0).Cells("コメント").Style.ForeColor = Color.White
                Else
                    sgi.isSameAsinCond = False
                    'DataGridViewを変更
                    dgvInputData.SelectedRows(0).Cells("SKU").Style.BackColor = Color.White
                    dgvInputData.SelectedRows(0).Cells("SKU").Style.ForeColor = Color.Black
                    dgvInputData.SelectedRows(0).Cells("Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ").Style.BackColor = Color.White
                    dgvInputData.SelectedRows(0).Cells("Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ").Style.ForeColor = Color.Black
                    dgvInputData.SelectedRows(0).Cells("ASIN").Style.BackColor = Color.White
                    dgvInputData.SelectedRows(0).Cells("ASIN").Style.ForeColor = Color.Black
                    dgvInputData.SelectedRows(0).Cells("コメント").Style.BackColor = Color.White
                    dgvInputData.SelectedRows(0).Cells("コメント").Style.ForeColor = Color.Black
                End If

                setCommentTag()

                ' Selecting the grid's last row, normally the new row, raises SelectionChanged,
                ' which clears the controls through init().
                dgvInputData.Rows(dgvInputData.Rows.Count - 1).Selected = True
            End If

        Catch ex As Exception
            ' Every failure in the save is logged and shown in a message box, and the handler then
            ' ends.
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 新規追加とデータ更新で同じ処理を使用している
    ''' </summary>
    Private Sub setSGI(ByVal SGI As SyuppinGoodsInfo)

        ' The length check uses the trimmed text, and the untrimmed text is stored. Going over
        ' MaxComment throws before any field of SGI is changed.
        If tabComment.SelectedTab IsNot Nothing Then
            If tabComment.SelectedTab.Controls(0).Text.Trim.Length > MaxComment Then
                Throw New ApplicationException("コメント文字数が" & MaxComment & "を超えています。" & MaxComment & "文字を超えないようにコメントを削除してください。")
            Else
                SGI.コメント = tabComment.SelectedTab.Controls(0).Text
                SGI.GD.Comment = SGI.コメント
            End If
        Else
            SGI.コメント = ""
            SGI.GD.Comment = ""
        End If

        ' Without a selected category the save stops with a message naming the current tab's
        ' caption.
        If cmbCategory.SelectedItem Is Nothing Then
            Throw New ApplicationException("カテゴリ情報が見つかりません。" & vbCrLf &
                                           "右下の詳細設定ボタンを押して" & vbCrLf &
                                           "カテゴリ「" & tabComment.SelectedTab.Text & "」を登録してください。" & vbCrLf)
        End If
        ' An empty category entry falls back to the part of the tab caption before "・".
        If cmbCategory.SelectedItem.ToString.Trim.Length > 0 Then
            SGI.ｶﾃｺﾞﾘｰ = cmbCategory.SelectedItem.ToString
        Else
            If tabComment.SelectedTab IsNot Nothing AndAlso tabComment.SelectedTab.Text.Split("・").Length > 0 Then
                SGI.ｶﾃｺﾞﾘｰ = tabComment.SelectedTab.Text.Split("・")(0)
            Else
                SGI.ｶﾃｺﾞﾘｰ = ""
            End If
        End If

        If tabComment.SelectedTab IsNot Nothing AndAlso tabComment.SelectedTab.Text.Split("・").Length > 0 Then
            ' Index 1 is the condition part of the caption, e.g. "Ｕ良" from "本・Ｕ良".
            SGI.せど楽ｺﾝﾃﾞｨｼｮﾝ = tabComment.SelectedTab.Text.Split("・")(1)
        Else
            SGI.せど楽ｺﾝﾃﾞｨｼｮﾝ = ""
        End If

        ' The condition combo must have a selected item, or ToString on Nothing throws.
        SGI.Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ = cmbConditionAmazon.SelectedItem.ToString

        ' e.g. "10(再生品)" stores "10".
        SGI.GD.Condition = SGI.Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ.Split("(")(0)


        SGI.価格 = txtKakaku.Text.Trim
        ' CurrentPrice keeps decimals, while ExhibitPrice rounds with VB's banker's rule, e.g.
        ' "1500.5" gives 1500 and "1501.5" gives 1502; non-numeric text sets both to 0.
        If IsNumeric(SGI.価格) Then
            SGI.GD.CurrentPrice = CType(SGI.価格, Decimal)
            SGI.GD.ExhibitPrice = CType(SGI.価格, Integer)
        Else
            SGI.GD.CurrentPrice = 0
            SGI.GD.ExhibitPrice = 0
        End If

        ' Only index 0 means optimisation on; any other index, including -1 for no selection,
        ' stores "しない" and sets NotPriceChange.
        SGI.最適化 = IIf(cmbSaitekika.SelectedIndex = 0, "する", "しない")
        If SGI.最適化 = "する" Then
            SGI.GD.NotPriceChange = False
        Else
            SGI.GD.NotPriceChange = True
        End If

        SGI.仕入 = cmbSiire.Text.Trim
        ' Non-numeric purchase text leaves GD.PurchasePrice as it was; the lower and upper limits
        ' below follow the same rule.
        If IsNumeric(SGI.仕入) Then
            SGI.GD.PurchasePrice = SGI.仕入
        End If
        SGI.数量 = numSuryo.Value
        If IsNumeric(SGI.数量) Then
            SGI.GD.Quantity = CType(SGI.数量, Integer)
        Else
            SGI.GD.Quantity = 1
        End If
        SGI.下限 = cmbKagen.Text.Trim
        If IsNumeric(SGI.下限) Then
            SGI.GD.LowPrice = CType(SGI.下限, Integer)
        End If
        SGI.上限 = cmbJogen.Text.Trim
        If IsNumeric(SGI.上限) Then
            SGI.GD.HighPrice = CType(SGI.上限, Integer)
        End If
        If Not isFBA Then
            SGI.設定送料 = cmbHaisou.Text.Trim
            If IsNumeric(SGI.設定送料) Then
                SGI.GD.addYobi("ShippingPrice", SGI.設定送料)
            End If
        End If

        ' A checked box stores "1" under the "isNotCod" key and an unchecked one stores "0"; the
        ' convenience-store box below works the same way with "isNotCvs".
        If chkCod.Checked Then
            SGI.代引き = True
            SGI.GD.addYobi("isNotCod", "1")
        Else
            SGI.代引き = False
            SGI.GD.addYobi("isNotCod", "0")
        End If
        If chkCvs.Checked Then
            SGI.コンビニ = True
            SGI.GD.addYobi("isNotCvs", "1")
        Else
            SGI.コンビニ = False
            SGI.GD.addYobi("isNotCvs", "0")
        End If

        SGI.海外 = cmbKaigaiHassou.Text.Trim.Split("　")(0)
        SGI.GD.OverSeaShip = CType(SGI.海外, Integer)
        If cmbShipGroup.SelectedItem IsNot Nothing Then
            SGI.ShipGroup = cmbShipGroup.SelectedItem
            SGI.GD.addYobi("ShipGroup", cmbShipGroup.SelectedItem.Trim)
            SGI.GD.ShipGroup = cmbShipGroup.SelectedItem.Trim
        Else
            SGI.ShipGroup = ""
            SGI.GD.ShipGroup = ""
        End If


        ' The ASIN doubles as the product id.
        SGI.GD.ProductId = SGI.ASIN
        '2020.1.20
        If Me.isFBA Then
            SGI.GD.Media = "FBA"
        End If

    End Sub


    ''' <summary>
    ''' Deletes the selected row's item from datasource after the user confirms.
    ''' </summary>
    Private Sub btnSakujo_Click(sender As Object, e As EventArgs) Handles btnSakujo.Click
        Try
            If dgvInputData.SelectedRows.Count = 1 AndAlso dgvInputData.SelectedRows(0).Cells(0).Value IsNot Nothing AndAlso
            MsgBoxResult.Yes = MsgBox("選択した行を削除しますか？", MsgBoxStyle.YesNo, "確認メッセージ") Then
                ' After the removal, the last row is selected so the form shows that row's state.
                ' Without the empty last row while the item goes out: Mono's grid would move its current cell onto
                ' that row and keep it there on a row no longer in the grid, and a later Clear or move of it throws.
                dgvInputData.AllowUserToAddRows = False
                datasource.RemoveAt(dgvInputData.SelectedRows(0).Index)
                dgvInputData.AllowUserToAddRows = True
                ' Selecting the last row, which is the new row again, raises SelectionChanged,
                ' which clears the controls through init().
                dgvInputData.Rows(dgvInputData.Rows.Count - 1).Selected = True
            End If
        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Remembers the clicked box, its caret and its trimmed text as the insertion point for the
    ''' F1–F5 phrases.
    ''' </summary>
    Private Sub myText_Click(sender As Object, e As EventArgs)
        Try
            nowSelectTextbox = sender
            selectionStart = CType(sender, TextBox).SelectionStart
            SelectionString = CType(sender, TextBox).Text.Trim
        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The pressed button is identified by its Text, not its name, so a button with any other
    ''' caption returns without inserting anything.
    ''' </summary>
    Private Sub btnF1_Click(sender As Object, e As EventArgs) Handles btnF5.Click,
                btnF4.Click,
                btnF3.Click,
                btnF2.Click,
                btnF1.Click
        Try

            Dim AddString As String
            Select Case DirectCast(sender, Button).Text
                Case "F1"
                    AddString = txtF1.Text.Trim
                Case "F2"
                    AddString = txtF2.Text.Trim
                Case "F3"
                    AddString = txtF3.Text.Trim
                Case "F4"
                    AddString = txtF4.Text.Trim
                Case "F5"
                    AddString = txtF5.Text.Trim
                Case Else
                    Exit Sub
            End Select

            ' Inserts the phrase at the remembered caret. For example, text "abcd" with caret 2
            ' and phrase "XY" gives "abXYcd" and caret 4.
            If SelectionString IsNot Nothing Then
                If selectionStart <= SelectionString.Length Then
                    Dim RetSst As Integer = selectionStart + AddString.Length
                    Dim RetStr As String = SelectionString.Substring(0, selectionStart) & AddString & SelectionString.Substring(selectionStart, SelectionString.Length - selectionStart)
                    ' If myText_TextChanged is attached to that box, it runs during this
                    ' assignment, and the next two lines then overwrite the caret and text it
                    ' recorded.
                    nowSelectTextbox.Text = RetStr.Trim
                    selectionStart = RetSst
                    SelectionString = RetStr.Trim
                Else
                    ' A remembered caret past the end of the text inserts nothing and only pulls
                    ' the position back to one before the box's end.
                    selectionStart = nowSelectTextbox.Text.Length - 1
                End If
            End If

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the shared insertion state current after each edit, so the next phrase goes at the
    ''' caret where the typing stopped.
    ''' </summary>
    Private Sub myText_TextChanged(sender As Object, e As EventArgs)
        Try
            nowSelectTextbox = sender
            selectionStart = CType(sender, TextBox).SelectionStart
            SelectionString = CType(sender, TextBox).Text.Trim
        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the phrase with the same splice as the F1–F5 buttons when F1 to F5 is pressed in a
    ''' box that has this handler attached; every other key returns at once.
    ''' </summary>
    Private Sub myText_KeyDown(sender As Object, e As KeyEventArgs)
        Try
            Dim AddString As String
            Select Case e.KeyCode
                Case Keys.F1
                    AddString = txtF1.Text.Trim
                Case Keys.F2
                    AddString = txtF2.Text.Trim
                Case Keys.F3
                    AddString = txtF3.Text.Trim
                Case Keys.F4
                    AddString = txtF4.Text.Trim
                Case Keys.F5
                    AddString = txtF5.Text.Trim
                Case Else
                    Exit Sub
            End Select
            If SelectionString IsNot Nothing Then
                If selectionStart <= SelectionString.Length Then
                    Dim RetStr As String = SelectionString.Substring(0, selectionStart) & AddString & SelectionString.Substring(selectionStart, SelectionString.Length - selectionStart)
                    nowSelectTextbox.Text = RetStr.Trim
                    selectionStart = selectionStart + AddString.Length
                    SelectionString = RetStr.Trim
                Else
                    selectionStart = nowSelectTextbox.Text.Length - 1
                End If
            End If

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the F1–F5 phrases whenever the category changes, including when the tab handler
    ''' sets it, using the same five-part "~" split.
    ''' </summary>
    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged

        'カテゴリが変わったのでF1～F5の補助ボタンの内容も変える
        Dim HojoStr As String
        Dim Category As String = cmbCategory.SelectedItem
        If CommentHojoDic.TryGetValue(Category, HojoStr) Then
            txtF1.Text = HojoStr.Split("~")(0)
            txtF2.Text = HojoStr.Split("~")(1)
            txtF3.Text = HojoStr.Split("~")(2)
            txtF4.Text = HojoStr.Split("~")(3)
            txtF5.Text = HojoStr.Split("~")(4)
        Else
            txtF1.Text = ""
            txtF2.Text = ""
            txtF3.Text = ""
            txtF4.Text = ""
            txtF5.Text = ""
        End If

    End Sub

End Class
End Namespace
