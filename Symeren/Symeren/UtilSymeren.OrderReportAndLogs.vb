Imports System.IO
Imports System.Text
Imports System.Text.Json
Imports System.Web
Imports System.Xml
Imports Newtonsoft.Json
Imports Symeren.CoreComponent
Imports Symeren.CoreComponent.Mail
Imports Symeren.DataBase
Imports Symeren.ModelAPI
Imports Symeren.ModelAPI.Bind
Imports My.Resources
Imports Symeren.VBReportExtention
Imports TAGBase
Imports VBReport.Core
Imports VBReport.Designer
Imports VBReport.Extensions.ImportExport.Excel
Imports VBReport.Provider.ActiveRecord
Imports VBReport.Tools.Calc
Imports VBReport.VBExpr
Imports VBReport.XlsReportCtrl
Imports WMWSServices
Imports Zepra.org.unicode
Imports ZXing
Imports ICSharpCode.SharpZipLib.Zip
Imports Symeren.ModelAPI.SpModel

Namespace Symeren
Partial Public Class UtilSymeren


    ''' <summary>
    ''' Downloads one order report by ID, turns each ordered item into an OrderByReport row, groups
    ''' the rows into ReportOrder objects, then registers customers, updates goods, saves the orders
    ''' and returns how many saves succeeded. When paramIsAll is True, only items whose
    ''' OrderDefineDate is on or after startDate are kept and no mobile mail is queued. When it is
    ''' False, startDate is never consulted. At the end Parameters.LastOrderTime and LastOrderID are
    ''' moved forward.
    ''' </summary>
    Public Shared Function getOrderByMWSReport(ReportID As Long, startDate As Date, Optional paramIsAll As Boolean = False) As Integer
        ' Counts failed load attempts. The Do loop stops retrying once ten attempts have failed.
        Dim count As Integer
        Dim LastOrderDate As Date
        Dim LastOrderID As String
        ' Counts only ReportOrder objects whose Save returned True, and is the function's result.
        Dim added As Integer

        Dim isAll As Boolean = paramIsAll
        ' Holds the text of the most recent load exception, so the final error and the parse-error
        ' log can report it.
        Dim xmlMessege As String


        ' One document object is reused across retries. Each successful Load replaces whatever an
        ' earlier attempt left in it.
        Dim mwsxml As XmlDocument = New XmlDataDocument
        Do

            Try
                'レポートを取得する
                If (UtilSymeren.SpApiOAuthFlag) Then
                    'SP-API 新規格対応

                    'SP-APIの場合、gzipが返ってくるので署名が異なる＆内容もgzip解凍した上での返却となる
                    Using oStream As IO.Stream = UtilAzure.ExcuteSpApiGetReport(ReportID)
                        ' The decompressed SP-API stream is always decoded as UTF-8 here, whatever
                        ' the XML declaration says.
                        Using reader = New StreamReader(oStream, System.Text.Encoding.UTF8)

                            mwsxml.Load(reader)

                        End Using
                    End Using

                Else



                    ' The MWS stream goes straight to Load, so XmlDocument takes the encoding from
                    ' the stream's byte order mark or XML declaration.
                    Using mwsget As IO.Stream = UtilAzure.ExcuteGetReportMwsApi(ReportID)
                        mwsxml.Load(mwsget)
                    End Using

                End If

                ' Leaving through GoTo skips both the retry condition and the Throw below, which
                ' is reached only when every attempt failed.
                GoTo LoadCompleted
            Catch ex As Exception
                xmlMessege = ex.ToString

                ' Every caught failure counts toward the limit of ten, including throttling.
                count += 1
                ' A throttled request waits 651 sleeps of MaxFree100 milliseconds before the next
                ' attempt, far longer than the wait for other errors.
                If ex.Message.Contains("throttled") Then
                    For i As Integer = 0 To 650
                        Threading.Thread.Sleep(MaxFree100)
                    Next
                ElseIf ex.Message.Contains("無効な文字です") Then
                    ' A parse error is not retried. Processing jumps ahead with whatever mwsxml
                    ' holds, and if it has no Message elements the list stays empty and the
                    ' function returns 0.
                    RaiseEvent Message("ReportId:" & ReportID & "が読み取れませんでした。")
                    UtilSymeren.ErrorLog("XmlDoc.Loadパースエラー" & xmlMessege)
                    GoTo LoadCompleted
                Else
                    ' Any other error waits 51 sleeps of MaxFree100 milliseconds and then tries
                    ' again.
                    For i As Integer = 0 To 50
                        Threading.Thread.Sleep(MaxFree100)
                    Next
                End If

                ' Lets the window process pending messages once between attempts. The sleep loops
                ' above do not do this.
                Application.DoEvents()

            End Try

        Loop While count < 10

        ' Reached only after ten failed attempts. The message carries the last exception's full
        ' text.
        Throw New ApplicationException("SP-API注文取得エラー " & xmlMessege)

LoadCompleted:

        ' Gets one entry per ordered item, so an order with three Item elements adds up to three
        ' rows.
        Dim list As New List(Of OrderByReport)

        'とりあえず文字列に変換
        Dim str As String = ""


        If (UtilSymeren.SpApiOAuthFlag) Then
            ' Logged as a single line because isOneLine is True. The count is the number of orders
            ' in the report.
            UtilSymeren.ErrorLog("[SP-API] XmlDoc.GetElementsByTagName(Message).Count: " & mwsxml.GetElementsByTagName("Message").Count.ToString(), True)
        End If


        ' Each Message element is one order. Order-level fields are read once here and are shared
        ' by all of that order's items.
        For Each MessegeElem As XmlElement In mwsxml.GetElementsByTagName("Message")

            str += MessegeElem.InnerText + vbCrLf

            ' Missing elements simply leave the matching property at its default, because every
            ' read below first checks that the element exists.
            Dim order As New OrderByReport


            'AmazonOrderIDエレメントの要素を取得
            If MessegeElem.GetElementsByTagName("AmazonOrderID").Item(0) IsNot Nothing Then order.OrderID = MessegeElem.GetElementsByTagName("AmazonOrderID").Item(0).InnerText

            'OrderDate注文受付日を入力貰う
            If MessegeElem.GetElementsByTagName("OrderDate").Item(0) IsNot Nothing Then order.OrderReceptDate = MessegeElem.GetElementsByTagName("OrderDate").Item(0).InnerText

            'OrderPostedDate注文決済日を入力して貰う
            If MessegeElem.GetElementsByTagName("OrderPostedDate").Item(0) IsNot Nothing Then order.OrderDefineDate = MessegeElem.GetElementsByTagName("OrderPostedDate").Item(0).InnerText

            'BuyerEmailAddress購入者のメール
            If MessegeElem.GetElementsByTagName("BuyerEmailAddress").Item(0) IsNot Nothing Then order.EMail = MessegeElem.GetElementsByTagName("BuyerEmailAddress").Item(0).InnerText

            'BuyerName購入者の名前
            If MessegeElem.GetElementsByTagName("BuyerName").Item(0) IsNot Nothing Then order.CustomerName = MessegeElem.GetElementsByTagName("BuyerName").Item(0).InnerText

            '購入者電話番号
            If MessegeElem.GetElementsByTagName("BuyerPhoneNumber").Item(0) IsNot Nothing Then order.buyer_phone_number = MessegeElem.GetElementsByTagName("BuyerPhoneNumber").Item(0).InnerText


            'BillingDataエレメントの請求データエレメントを取得
            If MessegeElem.GetElementsByTagName("BillingData").Item(0) IsNot Nothing Then
                ' Only the first BillingData element is used. Its CODCollectibleAmount and
                ' AlreadyPaid are looked up inside it, not across the whole message.
                Dim mwsBilling As XmlElement = MessegeElem.GetElementsByTagName("BillingData")(0)
                'CODCollectibleAmount代引き代
                If mwsBilling.GetElementsByTagName("CODCollectibleAmount").Item(0) IsNot Nothing Then order.CODCollectibleAmount = mwsBilling.GetElementsByTagName("CODCollectibleAmount").Item(0).InnerText

                'AlreadyPaid事前受取額(キャンペーン時ポイント含む)
                If mwsBilling.GetElementsByTagName("AlreadyPaid").Item(0) IsNot Nothing AndAlso mwsBilling.GetElementsByTagName("AlreadyPaid").Item(0).InnerText <> "" Then order.AlreadyPaid = Integer.Parse(mwsBilling.GetElementsByTagName("AlreadyPaid").Item(0).InnerText)

            End If

            'FulfillmentDataエレメントのその他みたいなのを取得
            If MessegeElem.GetElementsByTagName("FulfillmentData").Item(0) IsNot Nothing Then
                'FulfillmentDataエレメントのその他みたいなのを取得
                Dim mwsfuf As XmlElement = MessegeElem.GetElementsByTagName("FulfillmentData")(0)
                'Nameフィルフルメント時の名前
                If mwsfuf.GetElementsByTagName("Name").Item(0) IsNot Nothing Then order.ReceiverName = mwsfuf.GetElementsByTagName("Name").Item(0).InnerText

                'AddressFieldOne住所：行１
                If mwsfuf.GetElementsByTagName("AddressFieldOne").Item(0) IsNot Nothing Then
                    Dim Address As String = mwsfuf.GetElementsByTagName("AddressFieldOne").Item(0).InnerText
                    ' Every "?" in the address line becomes the full-width dash "－". The same
                    ' replacement is applied to all three address lines.
                    order.Address1 = Address.Replace("?", "－")
                End If

                'AddressFieldTwo住所：行２
                If mwsfuf.GetElementsByTagName("AddressFieldTwo").Item(0) IsNot Nothing Then
                    Dim Address As String = mwsfuf.GetElementsByTagName("AddressFieldTwo").Item(0).InnerText
                    order.Address2 = Address.Replace("?", "－")
                End If

                'AddressFieldThree住所：行3
                If mwsfuf.GetElementsByTagName("AddressFieldThree").Item(0) IsNot Nothing Then
                    Dim Address As String = mwsfuf.GetElementsByTagName("AddressFieldThree").Item(0).InnerText
                    order.Address3 = Address.Replace("?", "－")
                End If

                'StateOrRegion配送先の州／地方
                If mwsfuf.GetElementsByTagName("StateOrRegion").Item(0) IsNot Nothing Then order.Pref = mwsfuf.GetElementsByTagName("StateOrRegion").Item(0).InnerText

                '配送先の市区町村
                If mwsfuf.GetElementsByTagName("City").Item(0) IsNot Nothing Then order.City = mwsfuf.GetElementsByTagName("City").Item(0).InnerText

                'PostalCode配送先の郵便番号
                If mwsfuf.GetElementsByTagName("PostalCode").Item(0) IsNot Nothing Then order.Post = mwsfuf.GetElementsByTagName("PostalCode").Item(0).InnerText

                'CountryCode配送先の国コード
                If mwsfuf.GetElementsByTagName("CountryCode").Item(0) IsNot Nothing Then order.Country = mwsfuf.GetElementsByTagName("CountryCode").Item(0).InnerText

                '購入者電話番号
                If mwsfuf.GetElementsByTagName("PhoneNumber").Item(0) IsNot Nothing Then
                    ' This ship-to number is kept apart from buyer_phone_number, which comes from
                    ' BuyerPhoneNumber outside FulfillmentData.
                    order.ship_phone_number = mwsfuf.GetElementsByTagName("PhoneNumber").Item(0).InnerText
                End If

                'フルフィルメントの配送オプション（スケジュール対応の場合）
                If mwsfuf.GetElementsByTagName("FulfillmentServiceLevel").Item(0) IsNot Nothing Then
                    ' The match is exact and case-sensitive. Any other service level, such as
                    ' "Standard", sets isScheduled to False.
                    If mwsfuf.GetElementsByTagName("FulfillmentServiceLevel").Item(0).InnerText = "Scheduled" Then
                        order.isScheduled = True
                    Else
                        order.isScheduled = False
                    End If
                End If

                'フルフィルメントの配送オプション（優先配送の場合）
                If mwsfuf.GetElementsByTagName("FulfillmentServiceLevel").Item(0) IsNot Nothing Then
                    ' SameDay, NextDay and SecondDay count as expedited. Every other value,
                    ' including "Scheduled", gives False.
                    If mwsfuf.GetElementsByTagName("FulfillmentServiceLevel").Item(0).InnerText = "SameDay" _
                    Or mwsfuf.GetElementsByTagName("FulfillmentServiceLevel").Item(0).InnerText = "NextDay" _
                    Or mwsfuf.GetElementsByTagName("FulfillmentServiceLevel").Item(0).InnerText = "SecondDay" Then
                        order.isExpedited = True
                    Else
                        order.isExpedited = False
                    End If

                    ' This is searched in the whole message rather than in mwsfuf, and only when
                    ' the fulfillment data has a service level.
                    If MessegeElem.GetElementsByTagName("FulfillmentServiceLevel").Item(0) IsNot Nothing Then
                        order.ShipServiceLevel = MessegeElem.GetElementsByTagName("FulfillmentServiceLevel").Item(0).InnerText
                    End If

                    ' IsPrime is read only inside this branch, so an order without
                    ' FulfillmentServiceLevel keeps the default isPrime.
                    If MessegeElem.GetElementsByTagName("IsPrime").Item(0) IsNot Nothing Then
                        order.isPrime = MessegeElem.GetElementsByTagName("IsPrime").Item(0).InnerText
                    End If

                End If
            End If

            ' An order with no Item elements adds nothing to the list, even though its order-level
            ' fields were read.
            For i As Integer = 0 To MessegeElem.GetElementsByTagName("Item").Count - 1
                Dim mwsItem As XmlElement = MessegeElem.GetElementsByTagName("Item")(i)
                If i > 0 Then
                    ' From the second item on, a new OrderByReport is built from the previous one,
                    ' so the row already added to the list is not overwritten. Which order-level
                    ' values carry over is decided by that constructor.
                    order = New OrderByReport(order)
                End If

                'AmazonOrderItemCode各注文品目のist番号
                If mwsItem.GetElementsByTagName("AmazonOrderItemCode").Item(0) IsNot Nothing Then order.OrderGoodsID = mwsItem.GetElementsByTagName("AmazonOrderItemCode").Item(0).InnerText

                'SKU出品者から割り当てられたID
                If mwsItem.GetElementsByTagName("SKU").Item(0) IsNot Nothing Then order.SKU = mwsItem.GetElementsByTagName("SKU").Item(0).InnerText

                'Title商品名
                If mwsItem.GetElementsByTagName("Title").Item(0) IsNot Nothing Then
                    ' Tabs, carriage returns and line feeds are stripped so the title never spans
                    ' several lines.
                    order.GoodsName = mwsItem.GetElementsByTagName("Title").Item(0).InnerText
                    order.GoodsName = order.GoodsName.Replace(vbTab, "")
                    order.GoodsName = order.GoodsName.Replace(vbCr, "")
                    order.GoodsName = order.GoodsName.Replace(vbLf, "")

                End If

                'Quantity注文購入数
                If mwsItem.GetElementsByTagName("Quantity").Item(0) IsNot Nothing Then
                    ' A non-numeric quantity leaves Count at its default. A count of 0 or less
                    ' keeps the row out of the list further down.
                    If IsNumeric(mwsItem.GetElementsByTagName("Quantity").Item(0).InnerText) Then order.Count = mwsItem.GetElementsByTagName("Quantity").Item(0).InnerText
                End If

                'ScheduledDeliveryStartDate 配送希望時間帯の開始日時
                If mwsItem.GetElementsByTagName("ScheduledDeliveryStartDate").Item(0) IsNot Nothing Then
                    If IsDate(mwsItem.GetElementsByTagName("ScheduledDeliveryStartDate").Item(0).InnerText) Then
                        ' Text that IsDate rejects is skipped, and the existing value is kept.
                        order.ScheduleStartDate = mwsItem.GetElementsByTagName("ScheduledDeliveryStartDate").Item(0).InnerText
                    End If
                End If

                'ScheduledDeliveryEndDate 配送希望時間帯の終了日時
                If mwsItem.GetElementsByTagName("ScheduledDeliveryEndDate").Item(0) IsNot Nothing Then
                    If IsDate(mwsItem.GetElementsByTagName("ScheduledDeliveryEndDate").Item(0).InnerText) Then
                        order.ScheduleEndDate = mwsItem.GetElementsByTagName("ScheduledDeliveryEndDate").Item(0).InnerText
                    End If
                End If

                'ItemPriceエレメントの価格を入力貰う
                For Each mwsPrice As XmlElement In mwsItem.GetElementsByTagName("ItemPrice")
                    'Componentエレメントの項目を入力貰う
                    For Each mwsComp As XmlElement In mwsPrice.GetElementsByTagName("Component")
                        'Type要素を取得
                        If mwsComp.GetElementsByTagName("Type")(0) IsNot Nothing Then
                            '本体の価格か判定
                            If mwsComp.GetElementsByTagName("Type")(0).InnerText = "Principal" Then
                                'AmountからItemの商品価格を入力貰う
                                If mwsComp.GetElementsByTagName("Amount")(0) IsNot Nothing Then
                                    'ItemPriceの値が設定されていた場合
                                    If IsNumeric(mwsComp.GetElementsByTagName("Amount")(0).InnerText) Then order.Price = mwsComp.GetElementsByTagName("Amount")(0).InnerText
                                End If
                            ElseIf mwsComp.GetElementsByTagName("Type")(0).InnerText = "Tax" Then
                                ' The component Type picks the target property. If an item repeats
                                ' a Type, the later numeric Amount overwrites the earlier one, and
                                ' unknown Types are ignored.
                                If mwsComp.GetElementsByTagName("Amount")(0) IsNot Nothing Then
                                    'ItemPriceの値が設定されていた場合
                                    If IsNumeric(mwsComp.GetElementsByTagName("Amount")(0).InnerText) Then order.Tax = mwsComp.GetElementsByTagName("Amount")(0).InnerText
                                End If
                            ElseIf mwsComp.GetElementsByTagName("Type")(0).InnerText = "Shipping" Then
                                If mwsComp.GetElementsByTagName("Amount")(0) IsNot Nothing Then
                                    'ItemPriceの値が設定されていた場合
                                    If IsNumeric(mwsComp.GetElementsByTagName("Amount")(0).InnerText) Then order.ShippingPrice = mwsComp.GetElementsByTagName("Amount")(0).InnerText
                                End If
                            ElseIf mwsComp.GetElementsByTagName("Type")(0).InnerText = "ShippingTax" Then
                                If mwsComp.GetElementsByTagName("Amount")(0) IsNot Nothing Then
                                    'ItemPriceの値が設定されていた場合
                                    If IsNumeric(mwsComp.GetElementsByTagName("Amount")(0).InnerText) Then order.ShippingTax = mwsComp.GetElementsByTagName("Amount")(0).InnerText
                                End If
                            ElseIf mwsComp.GetElementsByTagName("Type")(0).InnerText = "CODFee" Then
                                ' The cash-on-delivery fee and its tax go to CODShippingPrice and
                                ' CODShippingTax. They are not added into Sum or TaxSum below.
                                If mwsComp.GetElementsByTagName("Amount")(0) IsNot Nothing Then
                                    'ItemPriceの値が設定されていた場合
                                    If IsNumeric(mwsComp.GetElementsByTagName("Amount")(0).InnerText) Then order.CODShippingPrice = mwsComp.GetElementsByTagName("Amount")(0).InnerText
                                End If
                            ElseIf mwsComp.GetElementsByTagName("Type")(0).InnerText = "CODFeeTax" Then
                                If mwsComp.GetElementsByTagName("Amount")(0) IsNot Nothing Then
                                    'ItemPriceの値が設定されていた場合
                                    If IsNumeric(mwsComp.GetElementsByTagName("Amount")(0).InnerText) Then order.CODShippingTax = mwsComp.GetElementsByTagName("Amount")(0).InnerText
                                End If
                            End If
                        End If
                    Next
                Next

                '販促情報
                'Promotionの項目を入力貰う
                For Each mwsPromRoot As XmlElement In mwsItem.GetElementsByTagName("Promotion")
                    ' Promotions are joined with "区" after each one, and "_SITE_WIDE_" is removed.
                    ' For example, "A_SITE_WIDE_" followed by "B" gives "A区B区".
                    order.PrmData &= mwsPromRoot.InnerText.Replace("_SITE_WIDE_", "") & "区"
                Next

                'ItemFeesエレメントの手数料を入力貰う
                If mwsItem.GetElementsByTagName("ItemFees")(0) IsNot Nothing Then
                    'Itemの手数料設定がある場合
                    Dim mwsCommission As XmlElement = mwsItem.GetElementsByTagName("ItemFees")(0)
                    'Amountエレメントの手数料を入力貰う
                    If mwsCommission.GetElementsByTagName("Amount") IsNot Nothing Then
                        'Item手数料の値が入っていた場合
                        If mwsCommission.GetElementsByTagName("Amount").Count > 0 AndAlso IsNumeric(mwsCommission.GetElementsByTagName("Amount")(0).InnerText) Then
                            ' Only the first Amount under the first ItemFees element is taken, so
                            ' further fee components are not added.
                            order.Commission = mwsCommission.GetElementsByTagName("Amount")(0).InnerText
                        End If
                    End If
                End If

                '小計は、値段×個数
                order.Sum = order.Price + order.ShippingPrice
                ' Sum is Price plus ShippingPrice, and TaxSum is Tax plus ShippingTax. For
                ' example, Price 1000 and ShippingPrice 350 give Sum 1350.
                order.TaxSum = order.Tax + order.ShippingTax

                ' With isAll False every row passes. With isAll True a row passes only if
                ' OrderDefineDate is not earlier than startDate.
                If (isAll = False) Or (isAll AndAlso (order.OrderDefineDate >= startDate)) Then
                    ' Rows whose Count is 0 or less are dropped, and they do not move
                    ' LastOrderDate or LastOrderID.
                    If order.Count > 0 Then
                        list.Add(order)
                        ' LastOrderDate keeps the latest OrderDefineDate among the added rows,
                        ' whatever order they appear in.
                        If LastOrderDate < order.OrderDefineDate Then
                            LastOrderDate = order.OrderDefineDate
                        End If
                        ' Unlike the date, this is the ID of the last added row in document order,
                        ' which need not be the newest order.
                        LastOrderID = order.OrderID
                    End If
                End If
                Application.DoEvents()
            Next
        Next

        ' Groups the item rows into ReportOrder objects under string keys. All later loops work on
        ' these grouped orders, not on single items.
        Dim dic As Dictionary(Of String, ReportOrder) = ReportOrder.setOrders(list)

        For Each item As KeyValuePair(Of String, ReportOrder) In dic
            Dim o As ReportOrder = item.Value
            ' Toll sums the item, cash-on-delivery and promotion amounts that ReportOrder reports.
            Dim Toll As Integer = o.getToll + o.getCODToll + o.getPromToll
            ' Before a fixed cutoff date Tax is 0. After it, the item tax and the COD fee tax are
            ' taken off Toll before the comparison.
            Dim Tax As Integer = If(Date.Now >= New Date(2021, 6, 1), o.getTax + o.getCODTollTax, 0)

            ' For example, Toll 3500 and Tax 300 give 3200, which is then compared with
            ' PriceForTrackingNo. The order needs a tracking number only when that amount is not
            ' below the threshold.
            o.needsTrackingNo = (Toll - Tax) >= UtilSymeren.PriceForTrackingNo
            o.isSuspended = False
        Next

        For Each item As KeyValuePair(Of String, ReportOrder) In dic
            Dim o As ReportOrder = item.Value
            Try
                ' Constructing a Customer from the order supplies the CustomerID. If construction
                ' fails, the error is logged and the order goes on to be updated and saved anyway.
                Dim Cus As New Customer(o)
                o.CustomerID = Cus.CustomerID
            Catch ex As Exception
                ErrorLog("顧客登録エラー " & ex.ToString(), False)
            End Try

            Application.DoEvents()
        Next


        Dim errorKeys As New List(Of String)

        For Each item As KeyValuePair(Of String, ReportOrder) In dic
            ' Goods information is updated for every order before any Save, so isSold is known
            ' when the message is raised.
            dbGoods.OrderInfoUpdate(item.Value)

            If item.Value.isSold Then
                RaiseEvent Message("販売済み商品受注(" & item.Value.getTitle & ")")
            End If


            Application.DoEvents()

        Next

        For Each key As String In errorKeys
            dic.Remove(key)
        Next

        For Each item As KeyValuePair(Of String, ReportOrder) In dic
            ' Save must return True for the order to count in the result and to be queued for
            ' mobile mail.
            If item.Value.Save Then
                added += 1
                If dbEnvironment.Environment.OMobileMailSend = True Then
                    ' Mail is queued only for ordinary runs, never when a full range is re-read
                    ' with isAll.
                    If isAll = False Then
                        AddSendingList(item.Value)
                    End If
                End If
            End If
            Application.DoEvents()
        Next
        ' Date.MinValue means no row was added, so the stored last order time is left unchanged.
        If LastOrderDate > Date.MinValue Then
            Parameters.LastOrderTime = LastOrderDate
        End If

        If LastOrderID IsNot Nothing Then
            Parameters.LastOrderID = LastOrderID
        End If
        ' The result counts saved orders, not item rows, so it can be smaller than the number of
        ' rows added to the list.
        Return added
    End Function

    ''' <summary>
    ''' Queues a mobile notification mail for one saved order. The mail is only added to
    ''' SendMailKeitaiList here, and it is always addressed to OMobileMeilAddress1.
    ''' </summary>
    Private Shared Sub AddSendingList(order As ReportOrder)

        ' The shared list is created on first use, so callers never have to initialise it.
        If SendMailKeitaiList Is Nothing Then SendMailKeitaiList = New List(Of SendMailInfo)

        Dim sendInfo As SendMailInfo
        Dim to_Address As String = dbEnvironment.Environment.OMobileMeilAddress1

        ' The subject is the product name prefixed with the system name.
        Dim Subject As String = ("せど楽:" & getGoodsTitle(order)).Replace(vbLf, vbCrLf)

        Dim Message As String = String.Empty

        ' Each goods row adds SKU, title and price, separated by blank lines, so an order with
        ' several goods lists them all in one mail.
        For Each item As OrderReportGoods In order.OrderGoodsList

            Message &= "SKU" & vbTab & item.SKU & vbCrLf & vbCrLf
            Message &= "タイトル" & vbTab & item.GoodsName & vbCrLf & vbCrLf
            Message &= "価格" & vbTab & item.Price & "円" & vbCrLf & vbCrLf & vbCrLf
        Next


        Message &= "Powerd By せど楽"

        Message = Message.Replace(vbLf, vbCrLf)


        ' Only the SendMailInfo object is built and stored. Sending it is left to whatever later
        ' reads SendMailKeitaiList.
        sendInfo = CreateSendMailInfo(Subject, Message, to_Address)

        SendMailKeitaiList.Add(sendInfo)

    End Sub

    Public Shared Function getName() As String

        Dim Name As String

        ' Only the TAG and Symeren systems are mapped. For any other SystemName, Name stays
        ' Nothing and Nothing is returned.
        Select Case SystemName
            Case Symeren.SystemList.TAG
                Name = "せど楽Ｍｋ－Ⅱ"
            Case Symeren.SystemList.Symeren
                Name = "せど楽"
        End Select

        Return Name
    End Function


    Public Shared Function Format(Str As String, Count As Integer) As String
        ' The one combining character in the literal is turned into "?" before the length is
        ' measured.
        Dim Str2 As String = Str.Replace("̪", "?")

        If Str2.Length < Count Then
            Dim Space As New StringBuilder(Str2)
            For i As Integer = 1 To Count - Str2.Length
                Space.Append("　")
            Next
            Str2 = Space.ToString
        End If


        Return Str2

    End Function

    ' Format(value, "yyyy/MM/dd") in the files means VB's Strings.Format; with Symeren.UtilSymeren
    ' imported for the project, the name finds this class first, so this overload hands such calls on.
    Public Shared Function Format(Expression As Object, Optional Style As String = "") As String
        Return Microsoft.VisualBasic.Strings.Format(Expression, Style)
    End Function

    ''' <summary>
    ''' Reads the volume serial number of the system drive through WMI and returns it as an
    ''' eight-character string. If the property is not found, the function returns Nothing.
    ''' </summary>
    Public Shared Function getHDDSerialNo() As String

        '起動ドライブの名前を取得
        Dim drv As String = Environment.ExpandEnvironmentVariables("%SystemDrive%").Substring(0, 1)


        'ＣドライブのDeviceIDを取得してシリアル番号取得
        Dim dsk As New System.Management.ManagementObject("Win32_LogicalDisk.DeviceID=""" & drv & ":""")
        'シリアル番号はVolumeSerialNumberプロパティにあるので、それを取得
        Dim r As System.Management.PropertyDataCollection.PropertyDataEnumerator = dsk.Properties.GetEnumerator()
        While (r.MoveNext())
            If CType(r.Current, System.Management.PropertyData).Name = "VolumeSerialNumber" Then
                Dim str As String = CType(r.Current, System.Management.PropertyData).Value.ToString
                ' Val reads the hexadecimal serial, and assigning the number to a String gives its
                ' decimal digits. For example, 1A2B3C4D becomes "439041101".
                Dim H As String = Val("&H" & str)
                If H.Length >= 8 Then
                    ' When there are eight or more digits, the last eight are kept, so "439041101"
                    ' becomes "39041101".
                    getHDDSerialNo = H.Substring(H.Length - 8, 8)
                Else

                    Dim Space As New StringBuilder

                    For i As Integer = 1 To 8 - H.Length
                        Space.Append("0")
                    Next

                    ' Shorter values get zeros appended on the right. For example, "255" becomes
                    ' "25500000".
                    getHDDSerialNo = H & Space.ToString

                End If
            End If
        End While
    End Function

    ''' <summary>
    ''' Writes the newest entry at the top of ErrorLog.txt next to the executable. Each call reads
    ''' the whole file and rewrites it. Any exception is swallowed, so logging never stops the
    ''' caller.
    ''' </summary>
    Public Shared Sub ErrorLog(line As String, Optional isOneLine As Boolean = False)
        'プロジェクトのEXEファイルのパスを取得する
        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Try
            Dim filePath As String = My.Application.Info.DirectoryPath & "\ErrorLog.txt"

            Dim preText As String
            Dim newLine As String = ""
            Dim Version As String = My.Application.Info.Version.ToString

            If File.Exists(filePath) Then
                reader = New StreamReader(filePath, Encoding.Default)
                preText = reader.ReadToEnd()
                reader.Close()
            Else
                preText = ""
            End If

            If isOneLine Then
                ' With isOneLine the entry ends in one line break. Otherwise a blank line follows
                ' it, which separates longer entries.
                newLine = Now.ToString & " (Ver:" & Version & ") " & line & vbCrLf & preText
            Else
                newLine = Now.ToString & " (Ver:" & Version & ") " & line & vbCrLf & vbCrLf & preText
            End If

            ' Since new text is placed first, cutting at 1,000,000 characters drops the oldest
            ' entries at the end of the file.
            If newLine.Length > 1000000 Then newLine = newLine.Substring(0, 1000000)

            ' FileMode.Create truncates the existing file, which is why the old text was read into
            ' preText first.
            writer = New StreamWriter(New FileStream(filePath, FileMode.Create), Encoding.Default)
            writer.Write(newLine)
            writer.Close()

        Catch ex As Exception


        Finally
            ' Closing a reader or writer a second time does nothing, so these calls are harmless
            ' after the Close calls above.
            If reader IsNot Nothing Then reader.Close()
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Works like ErrorLog but writes to ErrorLog2.txt and always adds a blank line after each
    ''' entry.
    ''' </summary>
    Public Shared Sub ErrorLog2(line As String)
        'プロジェクトのEXEファイルのパスを取得する
        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Try
            Dim filePath As String = My.Application.Info.DirectoryPath & "\ErrorLog2.txt"

            Dim preText As String
            Dim newLine As String = ""
            Dim Version As String = My.Application.Info.Version.ToString

            If File.Exists(filePath) Then
                reader = New StreamReader(filePath, Encoding.Default)
                preText = reader.ReadToEnd()
                reader.Close()
            Else
                preText = ""
            End If

            newLine = Now.ToString & " (Ver:" & Version & ") " & line & vbCrLf & vbCrLf & preText
            If newLine.Length > 1000000 Then newLine = newLine.Substring(0, 1000000)

            writer = New StreamWriter(New FileStream(filePath, FileMode.Create), Encoding.Default)
            writer.Write(newLine)
            writer.Close()

        Catch ex As Exception


        Finally
            If reader IsNot Nothing Then reader.Close()
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the newest SQL line first in SqlLog.txt, with no timestamp or version, and is capped
    ''' at 1,000,000 characters like the error logs.
    ''' </summary>
    Public Shared Sub SqlLog(line As String)
        'プロジェクトのEXEファイルのパスを取得する
        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Try
            Dim filePath As String = My.Application.Info.DirectoryPath & "\SqlLog.txt"

            Dim preText As String
            Dim newLine As String = ""
            Dim Version As String = My.Application.Info.Version.ToString

            If File.Exists(filePath) Then
                reader = New StreamReader(filePath, Encoding.Default)
                preText = reader.ReadToEnd()
                reader.Close()
            Else
                preText = ""
            End If

            newLine = line & vbCrLf & preText
            If newLine.Length > 1000000 Then newLine = newLine.Substring(0, 1000000)

            writer = New StreamWriter(New FileStream(filePath, FileMode.Create), Encoding.Default)
            writer.Write(newLine)
            writer.Close()

        Catch ex As Exception


        Finally
            If reader IsNot Nothing Then reader.Close()
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enables the shutdown privilege on this process's token. ShutDown calls it first, because
    ''' without that privilege the power-off request is refused.
    ''' </summary>
    Public Shared Sub AdjustToken()
        '　現在のプロセスのアクセストークンのハンドルを取得する
        Dim hToken As IntPtr
        ' The token functions exist only on NT-based Windows, so other platforms skip the whole
        ' step.
        If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            OpenProcessToken(GetCurrentProcess(), (TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY), hToken)

            '　特権の獲得
            Dim tp As New TOKEN_PRIVILEGES()
            ' One privilege entry is enabled. Its LUID is looked up by name into tp.Luid, and that
            ' value is then applied to the token.
            tp.Attributes = SE_PRIVILEGE_ENABLED
            tp.PrivilegeCount = 1
            LookupPrivilegeValue(Nothing, SE_SHUTDOWN_NAME, tp.Luid)
            AdjustTokenPrivileges(hToken, False, tp, 0, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub

    Public Shared Sub ShutDown()

        ' Must run before ExitWindowsEx so the process holds the shutdown privilege.
        AdjustToken()

        'シャットダウンする
        ExitWindowsEx(ExitWindows.PowerOff Or ExitWindows.ForceOthers, 0)

    End Sub

    ''' <summary>
    ''' Encrypts str as UTF-8 bytes with DES and returns the ciphertext as Base64. The same Key
    ''' bytes, resized by ResizeBytesArray, are used for both the key and the IV.
    ''' </summary>
    Public Shared Function EncryptString(str As String) As String
        Dim bytesIn As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
        Dim bytesKey As Byte() = System.Text.Encoding.UTF8.GetBytes(Key)
        ' DES needs an 8-byte key and IV, so the key bytes are fitted to the lengths the provider
        ' reports.
        des.Key = ResizeBytesArray(bytesKey, des.Key.Length)
        des.IV = ResizeBytesArray(bytesKey, des.IV.Length)
        Dim msOut As New System.IO.MemoryStream()
        Dim desEncrypt As System.Security.Cryptography.ICryptoTransform = des.CreateEncryptor()
        Dim cryptStream As New System.Security.Cryptography.CryptoStream(msOut, desEncrypt, System.Security.Cryptography.CryptoStreamMode.Write)
        cryptStream.Write(bytesIn, 0, bytesIn.Length)
        ' FlushFinalBlock writes the padded last block. Without it, msOut would lack the final
        ' bytes of the ciphertext.
        cryptStream.FlushFinalBlock()
        Dim bytesOut As Byte() = msOut.ToArray()
        cryptStream.Close()
        msOut.Close()
        Return System.Convert.ToBase64String(bytesOut)
    End Function

End Class

End Namespace
