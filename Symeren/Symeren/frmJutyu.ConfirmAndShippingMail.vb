' This form code moves orders through three lists, each filtered from Sales.listOrders by flags on
' ReportOrder. lstConfirm holds orders whose delivery sheet is printed but whose confirmation mail
' is not sent, and lstShippingMail holds orders whose confirmation mail is sent but whose shipping
' mail is not. The shared NowSelectOrder field carries the current order across list rebuilds, and
' each rebuild swaps it for the fresh instance with the same OrderID. Handlers that change flags
' or send mail then call Sales.init, SetHeaderInfo and a list rebuild, in that order. Shipping
' mail bodies come from createMailBody and are saved through ReportOrder.
Imports Symeren
Imports Symeren.DataBase

Namespace Symeren
Partial Public Class frmJutyu
    Inherits Form

    ''' <summary>
    ''' Shared flag set to True by every key press in txtShipmentNo; nothing here sets it back to
    ''' False, so once any key has been pressed, btnReserve_Click shows its completion message from
    ''' then on.
    ''' </summary>
    Private Shared KeyDownFlag As Boolean

    ''' <summary>
    ''' Finds a category for each goods line and converts it with ConvertCategoryName, keeping the
    ''' last converted value. The loop stops at the first line whose category maps to a fixed label.
    ''' For example, with categories "Kitchen" then "Books", "kitchen" equals its lowercase input
    ''' and the loop goes on, then "本" differs from "books" and ends it. An empty list, or lines
    ''' that all yield no category, return String.Empty.
    ''' </summary>
    Private Function GetContentName(ByVal orderGoodsList As List(Of OrderReportGoods)) As String
        Dim category As String = String.Empty
        Dim ret As String = String.Empty
        Dim productKey As String = String.Empty
        For Each item As OrderReportGoods In orderGoodsList
            Dim goodsData As Goods = dbGoods.getGoodsBySKU(item.SKU, False)
            category = goodsData.getYobi("Category")

            ' The stored "Category" value wins. Only when it is empty is a product lookup tried.
            If String.IsNullOrEmpty(category) Then

                ' The lookup key is the goods ProductId first, then the order line's ASIN. A line
                ' with neither is skipped.
                If String.IsNullOrEmpty(goodsData.ProductId) Then
                    If String.IsNullOrEmpty(item.ASIN) Then
                        Continue For
                    Else
                        productKey = item.ASIN
                    End If
                Else
                    productKey = goodsData.ProductId
                End If


                ' The first product's ProductGroup serves as the category. A Nothing or empty
                ' result skips the line.
                Dim filterList As List(Of Product) = GoodsInfo.getProductsForId(productKey)
                If filterList Is Nothing OrElse filterList.Count <= 0 Then
                    Continue For
                Else
                    category = filterList(0).ProductGroup
                End If
            End If
            Dim categoryName As String = ConvertCategoryName(category)
            ret = categoryName
            ' ConvertCategoryName returns unmatched input lowercased, so equality here means no
            ' keyword matched and the search continues.
            If category.ToLower <> categoryName Then
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Matches keywords case-insensitively as substrings, and the first match in this order wins.
    ''' For example, "Music DVD" gives "CD" because "music" is tested before "dvd". Unmatched input
    ''' comes back lowercased, e.g. "Kitchen" gives "kitchen". GetContentName only passes non-empty
    ''' values.
    ''' </summary>
    Private Function ConvertCategoryName(ByVal category As String) As String
        Dim ret As String = String.Empty
        If category.ToLower.Contains("book") Then
            ret = "本"
        ElseIf category.ToLower.Contains("music") Then
            ret = "CD"
        ElseIf category.ToLower.Contains("dvd") Then
            ret = "DVD"
        ElseIf category.ToLower.Contains("video") Then
            ret = "ビデオ"
        ElseIf category.ToLower.Contains("toy") Then
            ret = "おもちゃ"
        ElseIf category.ToLower.Contains("hobby") Then
            ret = "雑貨"
        Else
            ret = category.ToLower
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Rebuilds lstConfirm and reselects NowSelectOrder if it is still listed, otherwise the first
    ''' row. It then calls the selection handler directly so the preview refreshes even when the
    ''' selection did not change and no event fired.
    ''' </summary>
    Private Sub OrderConfirmDisp()
        Call lstConfirmDisp()
        If (Not NowSelectOrder Is Nothing AndAlso lstConfirm.Items.Contains(NowSelectOrder)) Then
            lstConfirm.SelectedItem = NowSelectOrder
        ElseIf lstConfirm.Items.Count > 0 Then
            lstConfirm.SelectedItem = lstConfirm.Items.Item(0)
        Else
            txtOrderConfirmMailBody.Text = ""
        End If
        lstConfirm_SelectedIndexChanged(New Object, New EventArgs)
    End Sub

    Private Sub lstConfirmDisp()
        lstConfirm.Items.Clear()
        lstConfirm.BeginUpdate()
        For Each report As ReportOrder In Sales.listOrders
            ' An order is listed only when its delivery sheet is printed and its confirmation mail
            ' is not yet sent.
            If (report.isDeliverySheetPrint And Not report.isOrderMailSend) Then
                ' NowSelectOrder is replaced by the new instance with the same OrderID so that the
                ' Items.Contains check in OrderConfirmDisp can match it.
                If (Not NowSelectOrder Is Nothing AndAlso report.OrderID = NowSelectOrder.OrderID) Then
                    NowSelectOrder = report
                End If
                Me.lstConfirm.Items.Add(report)

            End If
        Next
        lstConfirm.EndUpdate()
    End Sub


    Private Sub lstConfirm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConfirm.SelectedIndexChanged
        ' Only a single selection refreshes the preview. With several rows selected the panel
        ' keeps the earlier text, and btnSend_Click builds each body itself.
        If (IsNothing(lstConfirm.SelectedItem) = False AndAlso lstConfirm.SelectedItems.Count <= 1) Then
            NowSelectOrder = lstConfirm.SelectedItem
            Dim Order As ReportOrder = DirectCast(lstConfirm.SelectedItem, ReportOrder)
            txtOrderConfirmMailBody.Text = Sales.getConfirmMailDetail(Order)
            txtOrderMailTitle.Text = Sales.getMailTitle(Order, True)
        End If
    End Sub

    ''' <summary>
    ''' Sends confirmation mail for the whole list. It passes Nothing instead of a list, so edits
    ''' made in the preview text boxes are not applied here.
    ''' </summary>
    Private Sub btnBatchSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBatchSend.Click
        Try
            If lstConfirm.Items.Count < 1 Then
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor

            ' Both send buttons stay disabled until Finally re-enables them, including when the
            ' send throws.
            btnBatchSend.Enabled = False
            btnSend.Enabled = False

            Call Sales.BatchSendConfirmMail(Nothing, False, False)

            ' The list is cleared and rebuilt after Sales.init, but unlike btnSend_Click no row is
            ' reselected and the title box is not cleared.
            lstConfirm.Items.Clear()
            txtOrderConfirmMailBody.Text = ""

            Call Sales.init()
            Call SetHeaderInfo()
            Call lstConfirmDisp()

        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default

            btnBatchSend.Enabled = True
            btnSend.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sends confirmation mail for the selected orders only. A single selection sends the text as
    ''' edited in the preview boxes; with several rows, each order gets a freshly generated body and
    ''' title.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            If lstConfirm.Items.Count < 1 Then
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor


            btnBatchSend.Enabled = False
            btnSend.Enabled = False

            Dim List As New ArrayList

            For Each Order As ReportOrder In lstConfirm.SelectedItems
                If (lstConfirm.SelectedItems.Count = 1) Then
                    ' Full-width minus signs are turned into ASCII hyphens before sending; the
                    ' same replacement is applied in the multi-selection branch.
                    Order.MailBody = txtOrderConfirmMailBody.Text.Replace("−", "-")
                    Order.Subject = txtOrderMailTitle.Text
                Else
                    Order.MailBody = Sales.getConfirmMailDetail(Order).Replace("−", "-")
                    Order.Subject = Sales.getMailTitle(Order, True)
                End If

                List.Add(Order)
            Next

            Call Sales.BatchSendConfirmMail(List, False, True)

            txtOrderConfirmMailBody.Text = ""

            Call Sales.init()

            Call SetHeaderInfo()

            Call lstConfirmDisp()

            ' Row 0 is selected first, then OrderConfirmDisp rebuilds the list again and prefers
            ' NowSelectOrder if it is still listed before refreshing the preview.
            If 0 < Me.lstConfirm.Items.Count Then
                Me.lstConfirm.SelectedIndex = 0

            End If
            Call OrderConfirmDisp()
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default

            btnBatchSend.Enabled = True
            btnSend.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection one row down, clamped to the last row. With 5 rows, index 2 gives 3,
    ''' index 4 stays at 4, and no selection (-1) gives 0.
    ''' </summary>
    Private Sub btnOrderConfNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrderConfNext.Click
        Try
            If lstConfirm.Items.Count < 1 Then
                Exit Sub
            End If

            Dim nextIndex As Integer = lstConfirm.SelectedIndex
            If (nextIndex < lstConfirm.Items.Count - 1) Then
                nextIndex += 1
            Else
                nextIndex = lstConfirm.Items.Count - 1
            End If
            ' The current row is deselected first so only the new row stays selected. At the last
            ' row, nextIndex - 1 does not equal SelectedIndex, so nothing is deselected.
            If (lstConfirm.SelectedIndex >= 0 AndAlso lstConfirm.SelectedIndex = nextIndex - 1) Then
                lstConfirm.SetSelected(nextIndex - 1, False)
            End If
            ' Only a Button sender moves the selection; any other sender gets just the deselect
            ' step.
            If (TypeOf (sender) Is Button) Then
                lstConfirm.SelectedIndex = nextIndex
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection one row up, with anything below 2 going to 0. For example, index 3 gives
    ''' 2, and index 1, 0 or -1 gives 0.
    ''' </summary>
    Private Sub btnOrderConfPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrderConfPrev.Click
        Try
            If lstConfirm.Items.Count < 1 Then
                Exit Sub
            End If

            Dim PrevIndex As Integer = lstConfirm.SelectedIndex
            If (PrevIndex < 2) Then
                PrevIndex = 0
            Else
                PrevIndex -= 1
            End If
            If (lstConfirm.SelectedIndex = PrevIndex + 1) Then
                lstConfirm.SetSelected(PrevIndex + 1, False)
            End If
            ' Every row is cleared so that, after the next step, only PrevIndex is selected.
            For i As Integer = 0 To lstConfirm.Items.Count - 1
                lstConfirm.SetSelected(i, False)
            Next
            If (TypeOf (sender) Is Button) Then
                lstConfirm.SelectedIndex = PrevIndex
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub


    Private Sub lstOrderSheet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOrderSheet.SelectedIndexChanged
        ' With several orders selected, the sheet keeps showing the last single selection.
        If (IsNothing(lstOrderSheet.SelectedItem) = False AndAlso lstOrderSheet.SelectedItems.Count <= 1) Then
            ' SelectedItem is an Object assigned to a ReportOrder field through implicit
            ' conversion.
            NowSelectOrder = lstOrderSheet.SelectedItem
            Dim strAddress As String = "", strHassoName As String = "", strBody As String = ""
            ' Three strings are passed, but only strBody is displayed.
            Sales.getNohinsho(NowSelectOrder, strAddress, strHassoName, strBody)
            txtOrderSheet.Text = strBody
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If lstOrderSheet.Items.Count < 1 Then Exit Sub
        ' Nothing selected (-1) moves to the first row; the last row stays there.
        Dim nextIndex As Integer = Math.Min(lstOrderSheet.SelectedIndex + 1, lstOrderSheet.Items.Count - 1)
        ' Clearing first matters in a multi-select list, where setting SelectedIndex adds a row
        ' rather than replacing the selection.
        lstOrderSheet.ClearSelected()
        lstOrderSheet.SelectedIndex = nextIndex
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        If lstOrderSheet.Items.Count < 1 Then Exit Sub
        ' No selection (-1) and the first row (0) both give 0.
        Dim prevIndex As Integer = Math.Max(lstOrderSheet.SelectedIndex - 1, 0)
        lstOrderSheet.ClearSelected()
        lstOrderSheet.SelectedIndex = prevIndex
    End Sub

    ''' <summary>印刷しない: the selected orders count as printed without a sheet and move on to the confirmation mail.</summary>
    Private Sub btnNoPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoPrint.Click
        Try
            If lstOrderSheet.SelectedItems.Count < 1 Then Exit Sub
            For Each Order As ReportOrder In lstOrderSheet.SelectedItems
                ' Setting isDeliverySheetPrint is what lets lstConfirmDisp list the order in
                ' lstConfirm after Sales.init.
                Order.isDeliverySheetPrint = True
                ' update writes every flag plus the shipping mail body and title, so the order's
                ' in-memory values must be current; whatever it holds overwrites the stored
                ' values.
                ReportOrder.update(Order.OrderID, Order.isDeliverySheetPrint,
                                   Order.isShippingLavelPrint, Order.isOrderMailSend,
                                   Order.isShippingMailSend, Order.ShippingMail, Order.ShippingMailTitle)
            Next
            Call Sales.init()
            Call SetHeaderInfo()
            Call OrderSheetDisp()
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnOrderConfDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrderConfDelete.Click
        Try
            If lstConfirm.Items.Count < 1 Then
                Exit Sub
            End If

            ' The selection is copied first because removing rows from Items while enumerating
            ' SelectedItems would change the collection being enumerated.
            Dim DeliteOrderList As New List(Of ReportOrder)
            For Each order As ReportOrder In lstConfirm.SelectedItems
                DeliteOrderList.Add(order)
            Next

            ' With nothing selected, no prompt appears and nothing is deleted, but Sales.init and
            ' SetHeaderInfo still run. Cancel on the prompt stops before any deletion.
            If DeliteOrderList.Count > 0 AndAlso MsgBox(DeliteOrderList.Count & "件の受注データを完全に削除しますか？", MsgBoxStyle.OkCancel, "確認メッセージ") = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            For i As Integer = 0 To DeliteOrderList.Count - 1
                Dim order As ReportOrder = DeliteOrderList(i)
                Call ReportOrder.Delite(order.OrderID)
                ' Rows are removed from the list directly and the list is not rebuilt from
                ' Sales.listOrders. The preview text is not refreshed here.
                lstConfirm.Items.Remove(order)
            Next
            For i As Integer = 0 To lstConfirm.Items.Count - 1
                lstConfirm.SetSelected(i, False)
            Next
            Call Sales.init()

            Call SetHeaderInfo()
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the selected orders as having had their confirmation mail sent without sending
    ''' anything. This drops them from lstConfirm and qualifies them for lstShippingMail.
    ''' </summary>
    Private Sub btnNotDelivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotDelivery.Click
        Try
            If lstConfirm.Items.Count < 1 Then
                Exit Sub
            End If

            Dim OrderList As New List(Of ReportOrder)
            For Each Order As ReportOrder In lstConfirm.SelectedItems
                OrderList.Add(Order)
            Next

            For i As Integer = 0 To OrderList.Count - 1
                Dim Order As ReportOrder = OrderList(i)
                If (IsNothing(Order) = False) Then
                    Order.isOrderMailSend = True
                    ReportOrder.update(Order.OrderID, Order.isDeliverySheetPrint,
                                       Order.isShippingLavelPrint, Order.isOrderMailSend,
                                       Order.isShippingMailSend, Order.ShippingMail, Order.ShippingMailTitle)
                End If
            Next


            Call Sales.init()
            Call SetHeaderInfo()
            Call lstConfirmDisp()

            ' OrderConfirmDisp rebuilds the list once more and restores NowSelectOrder or the
            ' first row. Row 0 is then set as the selected index afterwards.
            Call OrderConfirmDisp()
            If 0 < Me.lstConfirm.Items.Count Then
                Me.lstConfirm.SelectedIndex = 0
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same rebuild-and-reselect pattern as OrderConfirmDisp to lstShippingMail, and
    ''' calls DeliveryMailDisplay directly so the fields refresh even if no event fired.
    ''' </summary>
    Private Sub ShippingMailDisp()
        ShippingMailListDisp()
        If (Not NowSelectOrder Is Nothing AndAlso lstShippingMail.Items.Contains(NowSelectOrder)) Then
            lstShippingMail.SelectedItem = NowSelectOrder
        ElseIf (lstShippingMail.Items.Count > 0) Then
            lstShippingMail.SelectedItem = lstShippingMail.Items.Item(0)
        End If
        DeliveryMailDisplay()
    End Sub

    Private Sub ShippingMailListDisp()
        lstShippingMail.Items.Clear()
        lstShippingMail.BeginUpdate()
        For Each report As ReportOrder In Sales.listOrders
            ' An order is listed only when its confirmation mail is sent and its shipping mail is
            ' not.
            If (report.isOrderMailSend And Not report.isShippingMailSend) Then
                If (Not NowSelectOrder Is Nothing AndAlso NowSelectOrder.OrderID = report.OrderID) Then
                    NowSelectOrder = report
                End If
                Me.lstShippingMail.Items.Add(report)
            End If
        Next
        lstShippingMail.EndUpdate()
    End Sub

    Private Sub lstShippingMail_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstShippingMail.SelectedIndexChanged
        ' Unlike the confirmation list, this also runs with nothing selected. NowSelectOrder then
        ' becomes Nothing and DeliveryMailDisplay clears the fields.
        If (lstShippingMail.SelectedItems.Count <= 1) Then
            NowSelectOrder = lstShippingMail.SelectedItem
            DeliveryMailDisplay()
            ' Focus goes to the shipment number box so a number can be typed or scanned right
            ' after choosing an order.
            txtShipmentNo.Focus()
        End If
    End Sub

    Private Sub DeliveryMailDisplay()
        If (IsNothing(lstShippingMail.SelectedItem) = False) Then
            Dim Order As ReportOrder = DirectCast(lstShippingMail.SelectedItem, ReportOrder)

            Dim CustomerName As String = Order.CustomerName
            Dim ShippingMailBody As String
            Dim ShippmentNo As String
            Dim ShippmentCompnay As String
            ' The three locals start as Nothing, and in VB Nothing = "" is True. If no body is
            ' stored, the generate branch below is taken.
            ReportOrder.setShippingMailData(Order.OrderID, ShippingMailBody, ShippmentNo, ShippmentCompnay)
            Dim ShippingMailTitle As String = ReportOrder.getShippingMailTitle(Order.OrderID)
            If ShippingMailBody = "" Then
                ' The default company must be placed in the combo first, because createMailBody
                ' picks its template from the combo's current selection. The body is generated
                ' with an empty shipment number.
                cmbShippmentCompany.Text = getDefaultShippmentCompany()
                ShippingMailBody = createMailBody(Order, "")

                txtShipmentBody.Text = ShippingMailBody
                txtShipmentNo.Text = ""

            Else
                txtShipmentBody.Text = ShippingMailBody
                cmbShippmentCompany.Text = ShippmentCompnay
                txtShipmentNo.Text = ShippmentNo

            End If
            ' An empty stored title falls back to Sales.getMailTitle with False, whereas the
            ' confirmation mail uses True.
            If (ShippingMailTitle = "") Then
                txtShippingMailTitle.Text = Sales.getMailTitle(Order, False)
            Else
                txtShippingMailTitle.Text = ShippingMailTitle
            End If
        Else
            txtShipmentBody.Text = ""
            txtShipmentNo.Text = ""
            txtShippingMailTitle.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds a shipping mail in this order: greeting, a blank line, the carrier template, goods
    ''' expansion, tag replacement, shipment number tags, then the signature. strShippingMail starts
    ''' as Nothing, which VB concatenation treats as an empty string.
    ''' </summary>
    Private Function createMailBody(ByVal Order As ReportOrder, ByVal strShipmentNo As String) As String
        Dim strShippingMail As String

        '「冒頭に付け加える文字列」を取得します。
        Dim strHead As String = dbEnvironment.Environment.DeliveryGreeting
        ' When no greeting is configured, a built-in one is used. Its [[...]] tags are resolved
        ' later by setGoods and ReplaceTag.
        If (strHead = "") Then
            strHead = "[[購入者氏名]] 様" & vbCrLf & vbCrLf & "この度はAmazonマーケットプレイス出品商品をご注文いただき、" & vbCrLf & "まことにありがとうございます。" & vbCrLf & vbCrLf & "本日（[[本日日付]]）、下記ご注文商品の発送を行いました。" & vbCrLf & vbCrLf
            strHead = strHead & "■　ご注文内容" & vbCrLf
            strHead = strHead & "-----------------------------------------------------------------" & vbCrLf
            strHead = strHead & "○ご注文商品" & vbCrLf
            strHead = strHead & "[[商品名]]" & vbCrLf
            strHead = strHead & "○商品発送先" & vbCrLf & "[[発送先住所]]" & vbCrLf
            strHead = strHead & "[[発送先氏名]] 様" & vbCrLf & vbCrLf
            strHead = strHead & "-----------------------------------------------------------------" & vbCrLf & vbCrLf
        End If

        strShippingMail = strShippingMail & strHead & vbCrLf

        Dim ShippmentCompany As Integer
        ' With no combo selection, the configured DeliveryMailDefault code is used instead of the
        ' combo position.
        If (cmbShippmentCompany.SelectedItem Is Nothing) Then
            ShippmentCompany = dbEnvironment.Environment.DeliveryMailDefault
        Else
            ' The carrier code is the combo position plus one; for example, the third entry gives
            ' 3. That code is matched against the UtilSymeren.DELIVERY_ constants, so reordering
            ' the combo items changes which template is used.
            ShippmentCompany = cmbShippmentCompany.SelectedIndex + 1
        End If
        Dim strBodyShippingMail As String = String.Empty

        ' A code that matches no case, or a carrier whose configured template is empty, falls
        ' through to GetDefaultDeliveryMailBody for that code.
        Select Case ShippmentCompany
            Case UtilSymeren.DELIVERY_YAMATO
                strBodyShippingMail = dbEnvironment.Environment.DeliveryYamato
            Case UtilSymeren.DELIVERY_SASHI
                strBodyShippingMail = dbEnvironment.Environment.DeliverySashi
            Case UtilSymeren.DELIVERY_YUPACK
                strBodyShippingMail = dbEnvironment.Environment.DeliveryYupack
            Case UtilSymeren.DELIVERY_SAGAWA
                strBodyShippingMail = dbEnvironment.Environment.DeliverySagawa
            Case UtilSymeren.DELIVERY_500
                strBodyShippingMail = dbEnvironment.Environment.DeliveryExpress500
            Case UtilSymeren.DELIVERY_CLICKPOST
                strBodyShippingMail = dbEnvironment.Environment.DeliveryClickPost
            Case UtilSymeren.DELIVERY_YUPACKET
                strBodyShippingMail = dbEnvironment.Environment.DeliveryYuPacket
            Case UtilSymeren.DELIVERY_OTHER1
                strBodyShippingMail = dbEnvironment.Environment.DeliveryOther1
            Case UtilSymeren.DELIVERY_OTHER2
                strBodyShippingMail = dbEnvironment.Environment.DeliveryOther2
            Case UtilSymeren.DELIVERY_OTHER3
                strBodyShippingMail = dbEnvironment.Environment.DeliveryOther3
        End Select
        If (String.IsNullOrEmpty(strBodyShippingMail)) Then
            strBodyShippingMail = UtilSymeren.GetDefaultDeliveryMailBody(ShippmentCompany)
        End If
        strShippingMail = strShippingMail & strBodyShippingMail
        '商品に関する項目を取得します。
        strShippingMail = UtilSymeren.setGoods(Order, strShippingMail)
        'ここで、置換可能タグをすべて置き換えます。 
        strShippingMail = UtilSymeren.ReplaceTag(strShippingMail, Order)

        'ここで、荷物番号に関する項目を取得します。 
        strShippingMail = strShippingMail.Replace("[[荷物番号]]", strShipmentNo)
        ' Both tag names receive the same number. An empty number, as passed from
        ' DeliveryMailDisplay, simply removes them.
        strShippingMail = strShippingMail.Replace("[[追跡番号]]", strShipmentNo)
        'ここでカスタマイズされた文字列を取得、設定します。 
        strShippingMail = strShippingMail & vbCrLf & vbCrLf & dbEnvironment.Environment.MailSigneture
        Return strShippingMail
    End Function

    Private Sub txtShipmentNo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtShipmentNo.KeyDown
        ' KeyDownFlag is set before the order check, so any key press counts, even one that ends
        ' in the "no order" message.
        Dim Order As ReportOrder = lstShippingMail.SelectedItem
        KeyDownFlag = True
        If Order Is Nothing Then
            MsgBox("注文データがありません。", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtShipmentNo.Text = ""
            Exit Sub
        End If
        If e.KeyCode = Keys.Enter Then
            ' The confirmation prompt appears only when the number is blank and a shipping mail is
            ' already stored. Answering No leaves everything unchanged.
            If (txtShipmentNo.Text.Trim = "" And Not ReportOrder.getShippingMail(Order.OrderID) = "") Then
                If MsgBoxResult.No = MsgBox("追跡番号が入力されていません。このまま続けると追跡番号が本文に入力されません。処理を継続しますか？", MsgBoxStyle.YesNo, "確認メッセージ") Then
                    Exit Sub
                End If
            End If

            Dim ShipmentNo As String = txtShipmentNo.Text.Trim
            ' Strips one matching pair of uppercase A characters from both ends, e.g. "A1234A"
            ' gives "1234". The Length guard keeps Substring valid: a lone "A" starts and ends
            ' with "A", but its length of 1 would give a count of -1.
            If ShipmentNo.Length >= 2 AndAlso ShipmentNo.StartsWith("A") And ShipmentNo.EndsWith("A") Then
                ShipmentNo = ShipmentNo.Substring(1, ShipmentNo.Length - 2)
            End If
            ' Applies the same stripping to lowercase a, e.g. "a12a" gives "12". It runs after the
            ' uppercase check, so "AaXaA" becomes "X".
            If ShipmentNo.Length >= 2 AndAlso ShipmentNo.StartsWith("a") And ShipmentNo.EndsWith("a") Then
                ShipmentNo = ShipmentNo.Substring(1, ShipmentNo.Length - 2)
            End If
            If Not Order Is Nothing Then

                ' The combo's SelectedItem is an Object passed to a String parameter through
                ' implicit conversion.
                Call Reserve(Order, ShipmentNo, cmbShippmentCompany.SelectedItem)

            End If

            ' After saving, the selection advances to the next order so numbers can be entered one
            ' after another.
            btnDeliveryAttentionNext_Click(sender, e)

        ElseIf e.KeyCode = Keys.A And e.Control Then
            ' Ctrl+A assigns each index in turn. In a multi-select list each assignment adds a
            ' row, so all rows end up selected.
            For i As Integer = 0 To lstShippingMail.Items.Count - 1
                lstShippingMail.SelectedIndex = i
            Next
        ElseIf e.KeyCode = Keys.Up And e.Shift Then
            lstShippingMail.Focus()
            lst_KeyDown(sender, e)
        ElseIf e.KeyCode = Keys.Down And e.Shift Then
            lstShippingMail.Focus()
            lst_KeyDown(sender, e)
        ElseIf (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) AndAlso tbcSelles.SelectedIndex = 4 Then
            If (e.KeyCode = Keys.Up) Then
                btnDeliveryAttentionPrev_Click(sender, e)
            ElseIf (e.KeyCode = Keys.Down) Then
                btnDeliveryAttentionNext_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the number and regenerates the body from the button. Unlike the Enter path, the
    ''' trimmed text is used without stripping the surrounding A characters.
    ''' </summary>
    Private Sub btnReserve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReserve.Click
        Try
            If lstShippingMail.Items.Count < 1 Then
                Exit Sub
            End If
            Dim Order As ReportOrder = lstShippingMail.SelectedItem
            If Not IsNothing(Order) Then
                Call Reserve(Order, txtShipmentNo.Text.Trim, cmbShippmentCompany.SelectedItem)
            End If
            If (KeyDownFlag = True) Then
                MessageBox.Show("保存が終了しました。", "完了通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the shipment number and company on the in-memory order and in the database, then
    ''' regenerates, stores and shows the body. The title saved with it is whatever
    ''' txtShippingMailTitle holds at that moment.
    ''' </summary>
    Private Sub Reserve(ByVal Order As ReportOrder, ByVal strShippmentNo As String, ByVal ShippmentComapany As String)
        Order.ShippmentNo = strShippmentNo
        Order.ShippmentCompany = ShippmentComapany

        ' ReportOrder's setters double single quotes themselves, so the raw values are passed.
        ReportOrder.setShippmentNoAndShippmentComany(Order.OrderID, strShippmentNo, ShippmentComapany)


        ' The body is rebuilt from the templates, so manual edits in txtShipmentBody are replaced.
        ' btnBodyUpdate_Click is the way to save edited text.
        Dim strShippingMail As String = createMailBody(Order, strShippmentNo)

        Order.ShippingMail = strShippingMail

        ReportOrder.setShippingMail(Order.OrderID, strShippingMail, txtShippingMailTitle.Text)

        txtShipmentBody.Text = strShippingMail
    End Sub


    ''' <summary>
    ''' Saves the body and title exactly as edited, without regenerating them and without touching
    ''' the shipment number or company.
    ''' </summary>
    Private Sub btnBodyUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBodyUpdate.Click
        Dim Order As ReportOrder = lstShippingMail.SelectedItem
        If Not Order Is Nothing Then
            ReportOrder.setShippingMail(Order.OrderID, txtShipmentBody.Text, txtShippingMailTitle.Text)
            Order.ShippingMail = txtShipmentBody.Text
        End If
    End Sub

    ''' <summary>
    ''' Sends shipping mail for the selected orders. One selection uses the text boxes as edited.
    ''' With several rows, each order uses its stored body, or one generated from its stored number
    ''' and the default company, and its stored title, or a generated one.
    ''' </summary>
    Private Sub btnShippingMailSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShippingMailSend.Click
        Try
            If lstShippingMail.Items.Count < 1 Then
                Exit Sub
            End If

            btnShippingMailSend.Enabled = False
            btnDeliveryAttentionBatchSend.Enabled = False

            Dim ShippingMailList As New List(Of ReportOrder)
            For Each order As ReportOrder In lstShippingMail.SelectedItems
                If lstShippingMail.SelectedItems.Count = 1 Then
                    order.Subject = txtShippingMailTitle.Text
                    order.MailBody = txtShipmentBody.Text.Replace("−", "-")
                Else
                    Dim ShippingMailBody As String = ReportOrder.getShippingMail(order.OrderID)
                    If ShippingMailBody = "" Then
                        Dim ShipmentNo As String = ReportOrder.getShippmentNo(order.OrderID)
                        ' Setting the combo text steers createMailBody to the default company's
                        ' template, and the visible combo changes as a side effect.
                        cmbShippmentCompany.Text = getDefaultShippmentCompany()
                        ShippingMailBody = createMailBody(order, ShipmentNo)
                        order.MailBody = ShippingMailBody

                    Else
                        order.MailBody = ShippingMailBody
                    End If

                    order.Subject = ReportOrder.getShippingMailTitle(order.OrderID)
                    If order.Subject = "" Then
                        order.Subject = Sales.getMailTitle(order, False)
                    End If
                End If
                ShippingMailList.Add(order)
            Next

            Call ShippingMailBatchSend(ShippingMailList)

        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            btnShippingMailSend.Enabled = True
            btnDeliveryAttentionBatchSend.Enabled = True
        End Try
    End Sub

    Private Sub btnDeliveryAttentionBatchSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeliveryAttentionBatchSend.Click
        Try
            If lstShippingMail.Items.Count < 1 Then
                Exit Sub
            End If

            ' Unless isSyukaHyo is set, the user is warned that the shipping list may not be
            ' printed. OK continues and Cancel stops before anything is sent.
            If (Not isSyukaHyo) Then
                If MsgBox("出荷表を印刷してない可能性があります。このまま続けるなら「ＯＫ」を、出荷表を印刷するなら、「キャンセル」して出荷表を印刷してください。", MsgBoxStyle.OkCancel, "確認メッセージ") = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If

            btnDeliveryAttentionBatchSend.Enabled = False
            btnShippingMailSend.Enabled = False

            ' Nothing is passed instead of a list, unlike btnShippingMailSend_Click, which passes
            ' the prepared selected orders.
            Call ShippingMailBatchSend(Nothing)

        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default

            btnDeliveryAttentionBatchSend.Enabled = True
            btnShippingMailSend.Enabled = True
        End Try
    End Sub


End Class
End Namespace
