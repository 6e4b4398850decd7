' Runs three stages of order shipping on the form: sending shipping mails for orders in
' lstShippingMail, printing a delivery list, and building and uploading a tab-separated fulfilment
' file for orders in lstSyukaTuti. An order moves from the mail stage to the notice stage when its
' isShippingMailSend flag becomes true, because SyukaTutiListDisp lists only flagged orders from
' Sales.listOrders. NowSelectOrder and NowSelectGoodsNo pick the order and goods line that
' ItemDisplay shows and that the save button writes back. Handlers that change data persist it
' through ReportOrder, call Sales.init, redisplay the lists and call SetHeaderInfo. Uploading
' deletes the uploaded orders and their customers afterwards.
Imports System.IO

Namespace Symeren
Partial Public Class frmJutyu
    Inherits System.Windows.Forms.Form

#Region "発送連絡"

    ''' <summary>
    ''' Sends shipping mails for the given orders. When Orders is Nothing, it sends for every list
    ''' item not yet flagged as sent. Only orders that MailBatchSend returns are flagged and
    ''' persisted, so orders that were not sent stay in the mail stage.
    ''' </summary>
    Private Sub ShippingMailBatchSend(Orders As List(Of ReportOrder))

        Cursor = Cursors.WaitCursor

        If Orders Is Nothing Then
            ' A Nothing argument means "all unsent orders in the list"; a caller that passes an
            ' empty list sends nothing.
            Orders = New List(Of ReportOrder)
            '全ての委託販売注文をメール送信する
            For Each R_Order As ReportOrder In lstShippingMail.Items
                If Not R_Order.isShippingMailSend Then Orders.Add(R_Order)
            Next
        End If

        ' With no orders, the refresh and the message are skipped, and only the cursor is
        ' restored.
        If Orders.Count > 0 Then

            Dim ml_List As New List(Of IMail)

            For Each R_Order As ReportOrder In Orders
                ' The body is looked up in order: the cached MailBody, then the saved shipping
                ' mail, then a freshly generated body built with the tracking number. Both paths
                ' replace the full-width minus with an ASCII hyphen.
                If R_Order.MailBody = "" Then
                    Dim MailBody As String
                    MailBody = ReportOrder.getShippingMail(R_Order.OrderID).Replace("−", "-")
                    If MailBody = "" Then
                        ' The carrier combo box is reset to the default company before a body is
                        ' generated.
                        cmbShippmentCompany.Text = getDefaultShippmentCompany()
                        Dim ShipmentNo As String
                        ShipmentNo = ReportOrder.getShippmentNo(R_Order.OrderID)
                        MailBody = createMailBody(R_Order, ShipmentNo).Replace("−", "-")
                    End If
                    R_Order.MailBody = MailBody
                End If
                ' The subject is looked up the same way: the cached Subject, then the saved title,
                ' then Sales.getMailTitle with False.
                If R_Order.Subject = "" Then
                    R_Order.Subject = ReportOrder.getShippingMailTitle(R_Order.OrderID)
                    If R_Order.Subject = "" Then
                        R_Order.Subject = Sales.getMailTitle(R_Order, False)
                    End If

                End If
                ml_List.Add(R_Order)

            Next

            ' The returned ArrayList holds the orders that were actually sent, and its Count is
            ' what the message reports.
            Dim SendReprtList As ArrayList = UtilSymeren.MailBatchSend(ml_List)

            For Each R_ORDER As ReportOrder In SendReprtList
                R_ORDER.isShippingMailSend = True
                ' Persists all four flags together with the stored mail text and title for each
                ' sent order.
                ReportOrder.update(R_ORDER.OrderID, R_ORDER.isDeliverySheetPrint, R_ORDER.isShippingLavelPrint, R_ORDER.isOrderMailSend, R_ORDER.isShippingMailSend, R_ORDER.ShippingMail, R_ORDER.ShippingMailTitle)
            Next
            ' Clears the editors, then reinitialises Sales and redraws the lists and header so the
            ' new flags show.
            txtShipmentBody.Text = ""
            txtShipmentNo.Text = ""
            Sales.init()
            ShippingMailDisp()
            SetHeaderInfo()
            RaiseEvent Message("発送連絡メールを" & SendReprtList.Count & "通送りました。")

        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Moves the selection one row down and clamps it at the last row. For example, with 5 rows and
    ''' row 4 selected, the selection stays on row 4. With nothing selected (-1), NowIndex becomes
    ''' 0.
    ''' </summary>
    Private Sub btnDeliveryAttentionNext_Click(sender As Object, e As EventArgs) Handles btnDeliveryAttentionNext.Click

        Try

            If lstShippingMail.Items.Count < 1 Then
                Exit Sub
            End If
            Dim NowIndex As Integer = lstShippingMail.SelectedIndex
            If NowIndex < lstShippingMail.Items.Count - 1 Then
                NowIndex = NowIndex + 1
            Else
                NowIndex = lstShippingMail.Items.Count - 1
            End If

            ' SetSelected shows the list allows multiple selection, where setting SelectedIndex
            ' adds to the selection. The row being left is deselected first so that only one row
            ' stays selected.
            If NowIndex > 0 AndAlso lstShippingMail.SelectedIndex = NowIndex - 1 Then
                lstShippingMail.SetSelected(NowIndex - 1, False)
            End If
            ' When called with a ListBox as sender and nothing selected, the selection is left
            ' empty instead of being forced onto a row.
            If TypeOf sender Is ListBox And lstShippingMail.SelectedIndex = -1 Then
                '何もしない
            Else
                lstShippingMail.SelectedIndex = NowIndex
            End If

            cmbShippmentCompany.Text = getDefaultShippmentCompany()

            DeliveryMailDisplay()

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' Moves the selection one row up and clamps it at row 0. Both -1 and 1 map to 0, and for
    ''' example row 3 becomes row 2.
    ''' </summary>
    Private Sub btnDeliveryAttentionPrev_Click(sender As Object, e As EventArgs) Handles btnDeliveryAttentionPrev.Click

        Try

            If lstShippingMail.Items.Count < 1 Then
                Exit Sub
            End If
            Dim NowIndex As Integer = lstShippingMail.SelectedIndex
            If NowIndex < 2 Then
                NowIndex = 0
            Else
                NowIndex = NowIndex - 1
            End If

            ' Deselects the row being left. When row 0 was already selected, the check fails and
            ' row 0 stays selected.
            If lstShippingMail.SelectedIndex = NowIndex + 1 Then
                lstShippingMail.SetSelected(NowIndex + 1, False)
            End If


            lstShippingMail.SelectedItem = lstShippingMail.Items(NowIndex)

            cmbShippmentCompany.Text = getDefaultShippmentCompany()

            DeliveryMailDisplay()

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' Flags the selected orders as mailed without sending any mail, which moves them into the
    ''' shipment-notice list.
    ''' </summary>
    Private Sub btnShippingMailNoAction_Click(sender As Object, e As EventArgs) Handles btnShippingMailNoAction.Click

        Try

            If lstShippingMail.Items.Count < 1 Then
                Exit Sub
            End If

            Dim RowList As New List(Of ReportOrder)
            ' Takes a snapshot of SelectedItems before anything is persisted or redisplayed.
            For Each SelOrder As ReportOrder In lstShippingMail.SelectedItems
                RowList.Add(SelOrder)
            Next

            For i As Integer = 0 To RowList.Count - 1

                Dim Order As ReportOrder = RowList(i)

                ' Null items are skipped.
                If Not IsNothing(Order) Then

                    Order.isShippingMailSend = True
                    ReportOrder.update(Order.OrderID, Order.isDeliverySheetPrint, Order.isShippingLavelPrint, Order.isOrderMailSend, Order.isShippingMailSend, Order.ShippingMail, Order.ShippingMailTitle)

                End If

            Next

            txtShipmentBody.Text = ""
            txtShipmentNo.Text = ""
            Sales.init()
            ShippingMailDisp()
            SetHeaderInfo()

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

#End Region

#Region "発送票"

    ''' <summary>
    ''' Prints a delivery list covering every order in lstShippingMail, not only the selected ones.
    ''' Each order becomes one row of title, receiver, tracking number, goods total and cost total.
    ''' The column totals are accumulated and passed to the print routine.
    ''' </summary>
    Private Sub btnShipmentPrint_Click(sender As Object, e As EventArgs) Handles btnShipmentPrint.Click

        Try

            If lstShippingMail.Items.Count < 1 Then
                Exit Sub
            End If

            Dim List As New ArrayList
            Dim Sokazu As Integer = 0
            Dim sum As Integer = 0
            For Each Order As ReportOrder In lstShippingMail.Items

                Dim K_siire As Integer = 0
                Dim sum_siire As Integer = 0
                Dim arari As Integer = 0

                ' K_siire adds each goods Price once per line; Count is not applied.
                For Each Goods As OrderReportGoods In Order.OrderGoodsList
                    K_siire = K_siire + Goods.Price

                    ' In SP-API mode the cost is Price + ShippingPrice + Commission. Otherwise the
                    ' shipping is adjusted: SouryouDVD minus 80, SouryouBook minus 60, and any
                    ' other value becomes 260. For example, Price 1000 with an unmatched shipping
                    ' value adds 1260.
                    If Parameters.isSPAPI Then
                        sum_siire = sum_siire + (Goods.Price + Goods.ShippingPrice + Goods.Commission)
                    Else
                        Dim ShippingPrice As Integer
                        If Goods.ShippingPrice = UtilSymeren.SouryouDVD Then
                            ShippingPrice = UtilSymeren.SouryouDVD - 80
                        ElseIf Goods.ShippingPrice = UtilSymeren.SouryouBook Then
                            ShippingPrice = UtilSymeren.SouryouBook - 60
                        Else
                            ShippingPrice = 260
                        End If

                        sum_siire = sum_siire + (Goods.Price + ShippingPrice)
                    End If
                Next
                ' Takes 15% of the goods total: K_siire 1500 gives 225. CInt rounds to the nearest
                ' integer, with halves going to the even value.
                arari = CInt(K_siire * 0.15)

                Dim title As String = Order.getTitle
                Dim Atena As String = Order.ReceiverName
                ' The column named Tel carries the order's tracking number.
                Dim Tel As String = Order.ShippmentNo
                ' Integers are converted implicitly to strings here, then back to integers when
                ' the totals are summed.
                Dim K_siire_atena As String = K_siire

                '送料　手数料込
                Dim souryou_tesuu As String
                ' Example in non-SP-API mode: K_siire 1000 and sum_siire 1260 give arari 150, so
                ' the printed cost is 1110. In SP-API mode the 15% is not subtracted.
                If Parameters.isSPAPI Then
                    'もう決定している（商品単価＋送料）
                    souryou_tesuu = sum_siire
                Else
                    'もう決定している（商品単価＋DBに登録されている送料）
                    souryou_tesuu = sum_siire - arari
                End If

                Sokazu = Sokazu + K_siire_atena
                sum = sum + souryou_tesuu

                Dim Row() As String = {title, Atena, Tel, K_siire_atena, souryou_tesuu}
                List.Add(Row)
            Next

            startPrint()
            Print.PrintDeliverList(List, CellReport1, Sokazu, sum)
            endPrint()

            ' isSyukaHyo is set only when printing finishes without an exception.
            isSyukaHyo = True

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

#End Region

#Region "出荷通知"

    ''' <summary>
    ''' Rebuilds the notice list and keeps the previous order selected when it is still listed;
    ''' otherwise it selects the first row. An empty list leaves nothing selected.
    ''' </summary>
    Private Sub SyukaTutiDisp()

        SyukaTutiListDisp()

        ' Contains compares instances. The selection survives a reload because SyukaTutiListDisp
        ' swaps NowSelectOrder for the new instance that has the same OrderID.
        If Not IsNothing(NowSelectOrder) AndAlso lstSyukaTuti.Items.Contains(NowSelectOrder) Then

            lstSyukaTuti.SelectedItem = NowSelectOrder

        Else
            If lstSyukaTuti.Items.Count > 0 Then

                lstSyukaTuti.SelectedItem = lstSyukaTuti.Items(0)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Fills lstSyukaTuti with every order in Sales.listOrders whose mail has been sent.
    ''' </summary>
    Private Sub SyukaTutiListDisp()

        lstSyukaTuti.Items.Clear()
        lstSyukaTuti.BeginUpdate()

        For Each E_ORDER As ReportOrder In Sales.listOrders
            If E_ORDER.isShippingMailSend Then

                If Not IsNothing(NowSelectOrder) AndAlso NowSelectOrder.OrderID = E_ORDER.OrderID Then
                    NowSelectOrder = E_ORDER
                End If

                lstSyukaTuti.Items.Add(E_ORDER)
            End If
        Next

        lstSyukaTuti.EndUpdate()

    End Sub

    ''' <summary>
    ''' Warns about multi-goods orders. Because of Exit For, at most one title is collected, the
    ''' first one found.
    ''' </summary>
    Private Sub CheckPl()

        Dim PlList As New List(Of String)

        For Each Order As ReportOrder In lstSyukaTuti.Items

            If Order.OrderGoodsList.Count > 1 Then
                PlList.Add(Order.getTitle)
                Exit For
            End If

        Next
        Dim Over_p As String = ""
        If PlList.Count > 0 Then
            For Each PL As String In PlList
                Over_p = Over_p & PL & vbCrLf
            Next
            MsgBox(Over_p & "は複数商品注文です。商品ごとに個別に出荷通知情報を設定することができます。")
        End If

    End Sub

    Private Sub lstSyukaTuti_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSyukaTuti.SelectedIndexChanged

        If lstSyukaTuti.SelectedItems.Count < 2 Then

            NowSelectOrder = lstSyukaTuti.SelectedItem
            If NowSelectOrder Is Nothing Then Exit Sub

            ' For a multi-goods order, only Next is enabled and Prev keeps its current state.
            If NowSelectOrder.OrderGoodsList.Count > 1 Then
                btnNextItem.Enabled = True
            Else
                btnNextItem.Enabled = False
                btnPrevItem.Enabled = False
            End If
            NowSelectGoodsNo = 0
            ItemDisplay(NowSelectOrder)

        End If

    End Sub

    ''' <summary>
    ''' Advances to the next goods line. The guard exits when no next line exists: with 3 goods,
    ''' index 1 passes (3 &lt; 3 is false) and becomes 2. Then 3 &gt; 3 is false, so Next is
    ''' disabled.
    ''' </summary>
    Private Sub btnNextItem_Click(sender As Object, e As EventArgs) Handles btnNextItem.Click

        Try

            Dim Order As ReportOrder = lstSyukaTuti.SelectedItem
            If Order Is Nothing OrElse Order.OrderGoodsList.Count < NowSelectGoodsNo + 2 Then
                Exit Sub
            End If
            NowSelectGoodsNo += 1
            If Order.OrderGoodsList.Count > NowSelectGoodsNo + 1 Then
                btnNextItem.Enabled = True
                btnPrevItem.Enabled = True
            Else
                btnNextItem.Enabled = False
                btnPrevItem.Enabled = True
            End If
            ItemDisplay(Order)

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' Steps back one goods line. For example, index 1 becomes 0, which disables Prev and enables
    ''' Next; at index 0 the method exits.
    ''' </summary>
    Private Sub btnPrevItem_Click(sender As Object, e As EventArgs) Handles btnPrevItem.Click

        Try

            Dim Order As ReportOrder = lstSyukaTuti.SelectedItem
            If Order Is Nothing OrElse NowSelectGoodsNo - 1 < 0 Then
                Exit Sub
            End If
            NowSelectGoodsNo -= 1
            If NowSelectGoodsNo - 1 >= 0 Then
                btnNextItem.Enabled = True
                btnPrevItem.Enabled = True
            Else
                btnPrevItem.Enabled = False
                btnNextItem.Enabled = True
            End If
            ItemDisplay(Order)

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' Shows goods line NowSelectGoodsNo of the order; the index must be within OrderGoodsList.
    ''' Values stored on the goods line win, and the order-level values are fallbacks: the tracking
    ''' number falls back to ShippmentNo, the carrier name to GetCarrierName of the company, and the
    ''' method to the company.
    ''' </summary>
    Private Sub ItemDisplay(Order As ReportOrder)

        Dim OrderGoods As OrderReportGoods = Order.OrderGoodsList.Item(NowSelectGoodsNo)
        lblTitle.Text = OrderGoods.GoodsName
        txtOrderId.Text = Order.OrderID
        txtOrderItemId.Text = OrderGoods.OrderGoodsID

        txtQuantity.Text = OrderGoods.Count

        Dim nowTime As DateTime = Date.Now()
        ' An unset ship date is shown as the current time.
        If OrderGoods.ShipDate = Nothing Then
            dtpShipDate.Value = nowTime
        Else
            dtpShipDate.Value = OrderGoods.ShipDate
        End If

        txtCarrierCode.Text = "other"
        If Not OrderGoods.TrackingNumber Is Nothing Then
            txtTrackingNumber.Text = OrderGoods.TrackingNumber
        Else
            txtTrackingNumber.Text = Order.ShippmentNo
        End If

        ' An empty company is replaced by the default and written back onto the order, so later
        ' fallbacks use it as well.
        If Order.ShippmentCompany = "" Then
            Order.ShippmentCompany = getDefaultShippmentCompany()
        End If

        If Not OrderGoods.CarrierName Is Nothing Then
            txtCarrierName.Text = OrderGoods.CarrierName
        Else
            txtCarrierName.Text = GetCarrierName(Order.ShippmentCompany)
        End If

        If Not OrderGoods.Method Is Nothing Then
            txtShipMethod.Text = OrderGoods.Method
        Else
            txtShipMethod.Text = Order.ShippmentCompany
        End If

        If Order.isCOD Then
            lblCOD.Visible = True
        Else
            lblCOD.Visible = False
        End If

        If Order.isProm Then
            lblProm.Visible = True
        Else
            lblProm.Visible = False
        End If

        If Order.isSchedule Then
            lblSchedule.Visible = True
        Else
            lblSchedule.Visible = False
        End If

        If Order.isExpedited Then
            lblExpedited.Visible = True
        Else
            lblExpedited.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Uploads only the selected notice rows.
    ''' </summary>
    Private Sub btnKobetuUpLoad_Click(sender As Object, e As EventArgs) Handles btnKobetuUpLoad.Click

        Try

            Dim Orders As New List(Of ReportOrder)
            For Each Order As ReportOrder In lstSyukaTuti.SelectedItems
                Orders.Add(Order)
            Next

            UploadSyukaTuti(Orders)

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' Uploads every row in the notice list.
    ''' </summary>
    Private Sub btnUpLoad_Click(sender As Object, e As EventArgs) Handles btnUpLoad.Click

        Try

            Dim Orders As New List(Of ReportOrder)

            For Each Order As ReportOrder In lstSyukaTuti.Items
                Orders.Add(Order)
            Next

            UploadSyukaTuti(Orders)

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

#End Region

#Region "出荷通知"

    ''' <summary>
    ''' Writes the fulfilment feed and uploads it. The file is tab-separated, encoded with code page
    ''' 932, has one header line and one row per goods line of each order, and every line ends with
    ''' a trailing tab. After the upload, the orders and their customers are deleted and the list is
    ''' redrawn.
    ''' </summary>
    Private Sub UploadSyukaTuti(Orders As List(Of ReportOrder))

        Dim SyukaTuti_FileName As String = "SyukaTuti.txt"
        ' The file is written relative to the current directory, while the upload reads
        ' SymerenFolder\SyukaTuti.txt, so the two locations must coincide.
        Dim sw As New StreamWriter(SyukaTuti_FileName, False, System.Text.Encoding.GetEncoding(932))
        'ヘッダの書き込み
        'order - id order - item - id quantity   ship - date    carrier - code carrier - name    tracking - number    ship - method   cod - collection - method
        sw.Write("order-id" & vbTab)
        sw.Write("order-item-id" & vbTab)
        sw.Write("quantity" & vbTab)
        sw.Write("ship-date" & vbTab)
        sw.Write("carrier-code" & vbTab)
        sw.Write("carrier-name" & vbTab)
        sw.Write("tracking-number" & vbTab)
        sw.Write("ship-method" & vbTab)
        ' The header has nine columns, and every data row writes nine values in the same order.
        sw.WriteLine("cod-collection-method" & vbTab)

        For Each order As ReportOrder In Orders
            For Each OrderGoods As OrderReportGoods In order.OrderGoodsList

                ' The fallback rules match ItemDisplay, so the file carries what the detail panel
                ' showed.
                If order.ShippmentCompany = "" Then
                    order.ShippmentCompany = getDefaultShippmentCompany()
                End If

                Dim CarrierName As String
                If Not OrderGoods.CarrierName Is Nothing Then
                    CarrierName = OrderGoods.CarrierName
                Else
                    CarrierName = GetCarrierName(order.ShippmentCompany)
                End If

                Dim ship_method As String
                If Not OrderGoods.Method Is Nothing Then
                    ship_method = OrderGoods.Method
                Else
                    ship_method = order.ShippmentCompany
                End If

                sw.Write(order.OrderID & vbTab)
                sw.Write(OrderGoods.OrderGoodsID & vbTab)
                sw.Write(OrderGoods.Count & vbTab)
                Dim nowTime As DateTime = Now
                Dim ship_date As String
                ' 発送日(yyyy-MM-dd形式の文字列、発送連絡を行った日付を記述)。
                If OrderGoods.ShipDate = Nothing Then
                    ' The date is followed by a fixed midnight time with a +09:00 offset. An unset
                    ' ship date uses today.
                    ship_date = nowTime.ToString("yyyy-MM-dd") & "T00:00:00+09:00"
                Else
                    ship_date = OrderGoods.ShipDate.ToString("yyyy-MM-dd") & "T00:00:00+09:00"
                End If

                sw.Write(ship_date & vbTab)
                ' The carrier code is always written as "Other".
                sw.Write("Other" & vbTab)

                sw.Write(CarrierName & vbTab)
                '追跡番号
                If Not OrderGoods.TrackingNumber Is Nothing Then
                    sw.Write(OrderGoods.TrackingNumber & vbTab)
                Else
                    sw.Write(order.ShippmentNo & vbTab)
                End If

                sw.Write(ship_method & vbTab)
                ''Amazonでコレクトを選択しているか？
                If order.isCOD Then
                    sw.WriteLine("DirectPayment" & vbTab)
                Else
                    sw.WriteLine("" & vbTab)
                End If

            Next
        Next

        ' The writer is closed before the upload so the file is complete on disk.
        sw.Close()

        ' SpApiOAuthFlag picks the endpoint, and each endpoint takes its own spelling of the feed
        ' type.
        If SpApiOAuthFlag Then
            UtilAzure.ExcuteFileUploadSpApi(SymerenFolder & "\SyukaTuti.txt", "POST_FLAT_FILE_FULFILLMENT_DATA")
        Else
            UtilAzure.ExcuteFileUploadWmsApi(SymerenFolder & "\SyukaTuti.txt", "_POST_FLAT_FILE_FULFILLMENT_DATA_")
        End If

        FileBackup(SyukaTuti_FileName, "", False, "SyukaTuti_Log")

        ' Deletion runs only after the upload and backup calls return, and it cannot be undone. It
        ' removes the customer, the order row and the in-memory entry.
        For Each D_Order As ReportOrder In Orders
            Customer.Delete(D_Order.CustomerID)
            ReportOrder.Delite(D_Order.OrderID)
            Sales.listOrders.Remove(D_Order)
        Next
        CleraSyukaTuti()
        Sales.init()
        SyukaTutiDisp()

        SetHeaderInfo()

        MsgBox(Orders.Count & "件、出荷通知をアップロードしました。")

    End Sub

    ''' <summary>
    ''' Saves the edited shipment fields into the selected order's current goods line. It also
    ''' overwrites the order-level tracking number and company, so those become the fallback for the
    ''' order's other goods lines. The result is persisted through updateForShippmentNotification.
    ''' </summary>
    Private Sub btnReserveSyukaTuti_Click(sender As Object, e As EventArgs) Handles btnReserveSyukaTuti.Click

        Try

            NowSelectOrder = lstSyukaTuti.SelectedItem
            If NowSelectOrder Is Nothing Then Exit Sub

            Dim Order As Symeren.ReportOrder = NowSelectOrder
            Dim OrderReportGoods As OrderReportGoods = Order.OrderGoodsList.Item(NowSelectGoodsNo)

            Order.ShippmentNo = txtTrackingNumber.Text.Trim
            Order.ShippmentCompany = txtShipMethod.Text.Trim

            OrderReportGoods.TrackingNumber = txtTrackingNumber.Text.Trim
            OrderReportGoods.CarrierName = txtCarrierName.Text.Trim
            OrderReportGoods.Method = txtShipMethod.Text.Trim
            ' The ship date is assigned as a yyyy-MM-dd string.
            OrderReportGoods.ShipDate = dtpShipDate.Value.ToString("yyyy-MM-dd")

            Order.updateForShippmentNotification(OrderReportGoods.TrackingNumber, OrderReportGoods.Method)

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog("保存ボタンクリック時にエラー発生： " & ex.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' On Enter, strips one wrapping letter from the tracking number, for example "A123A" becomes
    ''' "123". The same is done separately for lowercase "a". A lone "A" is kept because of Length
    ''' &gt; 1, while "AA" becomes empty.
    ''' </summary>
    Private Sub txtTrackingNumber_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTrackingNumber.KeyDown

        If e.KeyCode = Keys.Enter Then

            If txtTrackingNumber.Text.Length > 1 And txtTrackingNumber.Text.StartsWith("A") And txtTrackingNumber.Text.EndsWith("A") Then
                txtTrackingNumber.Text = txtTrackingNumber.Text.Substring(1, txtTrackingNumber.Text.Length - 2)
            End If

            If txtTrackingNumber.Text.Length > 1 And txtTrackingNumber.Text.StartsWith("a") And txtTrackingNumber.Text.EndsWith("a") Then
                txtTrackingNumber.Text = txtTrackingNumber.Text.Substring(1, txtTrackingNumber.Text.Length - 2)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected notice orders after confirmation. Unlike the upload, this does not
    ''' delete customers. The IDs are logged as a comma-separated list.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Try

            If lstSyukaTuti.Items.Count < 1 Then Exit Sub

            Dim Rows As New List(Of ReportOrder)
            For Each order As ReportOrder In lstSyukaTuti.SelectedItems
                Rows.Add(order)
            Next

            ' With nothing selected, no confirmation is shown, and the loop does nothing before
            ' reporting 0 items.
            If Rows.Count > 0 Then
                Dim YoN As MsgBoxResult = MsgBox(Rows.Count & "件の出荷通知データを完全に削除しますか？", MsgBoxStyle.OkCancel, "確認メッセージ")
                If YoN = MsgBoxResult.Cancel Then Exit Sub
            End If

            Dim OrderIDList As String = ""

            For i As Integer = 0 To Rows.Count - 1

                Dim Order As ReportOrder = Rows(i)

                If Not IsNothing(Order) Then

                    ReportOrder.Delite(Order.OrderID)
                    Sales.listOrders.Remove(Order)

                    If OrderIDList = "" Then
                        OrderIDList = OrderIDList & Order.OrderID
                    Else
                        OrderIDList = OrderIDList & "," & Order.OrderID
                    End If

                End If

            Next

            ErrorLog("出荷通知データを削除しました。" & OrderIDList, False)


            RaiseEvent Message(Rows.Count & "件の出荷通知データを削除しました。")

            CleraSyukaTuti()
            Sales.init()
            SyukaTutiDisp()

            SetHeaderInfo()

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' Clears the mail-sent flag on the selected orders and persists it, which sends them back to
    ''' the shipping-mail stage. The moved IDs are logged.
    ''' </summary>
    Private Sub btnBacktoShippingMailSend_Click(sender As Object, e As EventArgs) Handles btnBacktoShippingMailSend.Click

        Try

            If lstSyukaTuti.Items.Count < 1 Then Exit Sub

            Dim Rows As New List(Of ReportOrder)
            For Each order As ReportOrder In lstSyukaTuti.SelectedItems
                Rows.Add(order)
            Next

            Dim OrderIDList As String = ""

            For i As Integer = 0 To Rows.Count - 1

                Dim Order As ReportOrder = Rows(i)

                If Not IsNothing(Order) Then

                    Order.isShippingMailSend = False
                    ReportOrder.update(Order.OrderID, Order.isDeliverySheetPrint, Order.isShippingLavelPrint, Order.isOrderMailSend, Order.isShippingMailSend, Order.ShippingMail, Order.ShippingMailTitle)

                    If OrderIDList = "" Then
                        OrderIDList = OrderIDList & Order.OrderID
                    Else
                        OrderIDList = OrderIDList & "," & Order.OrderID
                    End If

                End If

            Next

            ErrorLog("出荷通知から発送連絡へ戻しました。" & OrderIDList, False)

            RaiseEvent Message(Rows.Count & "件の出荷通知データを発送連絡へ戻しました。")

            ' Clears the detail fields before reinitialising Sales and rebuilding the list, so no
            ' stale order stays on screen.
            CleraSyukaTuti()
            Sales.init()
            SyukaTutiDisp()

            SetHeaderInfo()

        Catch ex As Exception

            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)

        End Try

    End Sub
#End Region

End Class
End Namespace
