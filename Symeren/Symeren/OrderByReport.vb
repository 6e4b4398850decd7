' Builds order records from tab-separated report lines, with the shared header row deciding which
' cell each field is read from. setHeader must run before any line is parsed, because it fills the
' shared HeaderList that every later parse uses until it is called again. The line constructor
' picks one of two layouts by cell count: English column names when a line has at least 48 cells,
' and Japanese column names otherwise. The other two constructors create a blank record or copy a
' subset of fields from another record.
Namespace Symeren
Public Class OrderByReport
    '引数なし新規生成
    Private Shared Header As String
    ''' <summary>
    ''' Replaces the shared header with the given tab-separated line. Each name is trimmed so stray
    ''' spaces don't break the exact-match lookups in the line constructor, and clearing first means
    ''' no names from an earlier header linger. Because HeaderList is shared, calling this changes
    ''' the cells that every later line is read from.
    ''' </summary>
    Public Shared Sub setHeader(ByVal Line As String)
        HeaderList.Clear()
        Header = Line
        'ヘッダー作成
        Dim Cols() As String = Header.Split(vbTab)
        For Each Col As String In Cols
            HeaderList.Add(Col.Trim)
        Next
    End Sub
    ''' <summary>
    ''' Holds the column names in header order, so a name's index here is the index of its cell in
    ''' each data line. IndexOf returns -1 for an absent name, which makes Cols(-1) throw, so every
    ''' name the line constructor looks up without a check must be in the header.
    ''' </summary>
    Private Shared HeaderList As New List(Of String)
    ''' <summary>
    ''' Starts every string as empty and every number at zero. The DateTime and Boolean fields keep
    ''' their type defaults, and PrmData and ShipServiceLevel stay Nothing.
    ''' </summary>
    Public Sub New()
        '新規生成
        Me.Status = ""
        Me.OrderID = ""
        Me.OrderGoodsID = ""
        Me.TransactionID = ""
        Me.GoodsName = ""
        Me.SyuppinID = ""
        Me.SKU = ""
        Me.Price = 0
        Me.Tax = 0
        Me.ShippingPrice = 0
        Me.ShippingTax = 0
        Me.Count = 0
        Me.Sum = 0
        Me.TaxSum = 0
        Me.BatchID = ""
        Me.EMail = ""
        Me.CustomerName = ""
        Me.ReceiverName = ""
        Me.Address1 = ""
        Me.Address2 = ""
        Me.Address3 = ""
        Me.City = ""
        Me.Pref = ""
        Me.Post = ""
        Me.Country = ""
        Me.Comment = ""
        Me.UPC = ""
        Me.buyer_phone_number = ""
        Me.ship_phone_number = ""
        Me.Commission = 0
        Me.PrmPrice = 0
        Me.PrmShippingPrice = 0
        Me.CODShippingPrice = 0
        Me.CODShippingTax = 0
    End Sub

    '他のオブジェクトで新規生成
    Public Sub New(ByVal OD As OrderByReport)
        '受注を生成
        Me.Status = OD.Status
        ' Copies only the listed fields. Tax, ShippingTax, PrmPrice, PrmShippingPrice, PrmData,
        ' CODShippingTax, CODCollectibleAmount, AlreadyPaid, isPrime, ShipServiceLevel and
        ' reporting_date are not copied, so they keep their type defaults (zero, False, Nothing or
        ' the DateTime default) rather than the source's values.
        Me.OrderID = OD.OrderID
        Me.OrderGoodsID = OD.OrderGoodsID
        Me.OrderReceptDate = OD.OrderReceptDate
        Me.TransactionID = OD.TransactionID
        Me.GoodsName = OD.GoodsName
        Me.SyuppinID = OD.SyuppinID
        Me.SKU = OD.SKU
        Me.Price = OD.Price
        Me.ShippingPrice = OD.ShippingPrice
        Me.Count = OD.Count
        Me.Sum = OD.Sum
        Me.TaxSum = OD.TaxSum
        Me.OrderDefineDate = OD.OrderDefineDate
        Me.BatchID = OD.BatchID
        Me.EMail = OD.EMail
        Me.CustomerName = OD.CustomerName
        Me.ReceiverName = OD.ReceiverName
        Me.Address1 = OD.Address1
        Me.Address2 = OD.Address2
        Me.Address3 = OD.Address3
        Me.City = OD.City
        Me.Pref = OD.Pref
        Me.Post = OD.Post
        Me.Country = OD.Country
        Me.Comment = OD.Comment
        Me.UPC = OD.UPC
        Me.buyer_phone_number = OD.buyer_phone_number
        Me.ship_phone_number = OD.ship_phone_number
        Me.Commission = OD.Commission
        Me.CODShippingPrice = OD.CODShippingPrice

        ' The scheduling fields are copied as they are, so an unset source date carries over as
        ' the DateTime default.
        Me.isScheduled = OD.isScheduled
        Me.ScheduleStartDate = OD.ScheduleStartDate
        Me.ScheduleEndDate = OD.ScheduleEndDate
        Me.isExpedited = OD.isExpedited
        '追加項目は更新時に入れていく

    End Sub

    '読込データによる生成
    Public Sub New(ByVal Line As String)
        ' Each ChrW(26) character is turned into a full-width hyphen before splitting, so that
        ' character never ends up in a field.
        Line = Line.Replace(ChrW(26), "－")
        Dim Cols() As String = Line.Split(vbTab)
        ' More than 47 cells selects the English-named layout and fixes Status to "FBA". For
        ' example, a 48-cell line takes this branch and a 47-cell line takes the Else branch. In
        ' both branches the cell positions come from HeaderList, not from the count.
        If Cols.Length > 47 Then

            '受注を生成
            'status-active  	amazon-order-id  	amazon-order-item-id  	purchase-date  	payments-date  	reporting-date  	promise-date  	days-past-promise  	buyer-email	buyer-name  	payment-method  	cod-collectible-amount  	recipient-name  	ship-address-1  	ship-address-2  	ship-address-3  	ship-city  	ship-state  	ship-postal-code  	ship-country  	ship-phone-number  	sku  	asin  	product-name  	quantity  	currency  	item-price  	item-tax  	shipping-price  	shipping-tax  	gift-wrap-price  	gift-wrap-tax  	item-promotion-discount  	ship-promotion-discount  	ship-city  	ship-state  	ship-postal-code  	ship-country  	promotion-ids  	item-weight-class  	cod-shipping-price  	cod-shipping-tax  	carrier	tracking-number  	estimated-arrival-date  	fulfillment-center-id  	fulfillment-channel  	is-prime  	shipping-service-level  	electronics-serial  	cost-price  	weee-tax-value  	weee-tax-value-tax  	packing-option
            'OrderStatus	AmazonOrderId	AmazonOrderItemId	OrderDate	OrderPaymentDate	OrderReportDate	PromiseDeliveryDate	DaysPastPromiseDate	BuyerEmail	BuyerName	PaymentMethod	CODCollectibleAmount	RecipientName	ShipAddress1	ShipAddress2	ShipAddress3	ShipCity	ShipState	ShipPostalCode	ShipCountry		sku	asin	ProductName	OrderQty	OrderCurrency	OrderItemPrice	OrderItemTax	ShippingPrice	ShippingTax	GiftWrapPrice	GiftWrapTax	PromoDiscount	ShipPromoDiscount	ShipCity	ShipState	ShipPostalCode	ShipCountry		ItemWeightClass	CODShippingPrice	CODShippingTax	Carrier	TrackingNumber	EstimatedArrivalDate	Fulfillment	OrderChannel	IsPrime	ShipServiceLevel
            Me.Status = "FBA"
            ' Fields this branch never assigns, such as TransactionID, SyuppinID, BatchID, Comment
            ' and UPC, stay Nothing. Sum, Tax and TaxSum stay zero, since this constructor does
            ' not run New().
            OrderID = Cols(HeaderList.IndexOf("amazon-order-id"))
            OrderGoodsID = Cols(HeaderList.IndexOf("amazon-order-item-id"))
            ' A date is only assigned when IsDate accepts the cell, so an empty or malformed cell
            ' leaves the DateTime default instead of throwing.
            If IsDate(Cols(HeaderList.IndexOf("purchase-date"))) Then
                OrderReceptDate = CDate(Cols(HeaderList.IndexOf("purchase-date")))
            End If
            GoodsName = Cols(HeaderList.IndexOf("product-name"))
            SKU = Cols(HeaderList.IndexOf("sku"))

            ' Each amount is read only if IsNumeric accepts it, so a blank cell leaves zero. CInt
            ' rounds fractional text to even, e.g. "1200" gives 1200 and "1200.5" gives 1200.
            If IsNumeric(Cols(HeaderList.IndexOf("item-price"))) Then
                Price = CInt(Cols(HeaderList.IndexOf("item-price")))
            End If
            If IsNumeric(Cols(HeaderList.IndexOf("shipping-price"))) Then
                ShippingPrice = CInt(Cols(HeaderList.IndexOf("shipping-price")))
            End If
            ' Count is read from the quantity-shipped column, so that name has to be in the header
            ' for any line taking this branch.
            If IsNumeric(Cols(HeaderList.IndexOf("quantity-shipped"))) Then
                Count = CInt(Cols(HeaderList.IndexOf("quantity-shipped")))
            End If
            If IsDate(Cols(HeaderList.IndexOf("payments-date"))) Then
                OrderDefineDate = CDate(Cols(HeaderList.IndexOf("payments-date")))
            End If
            EMail = Cols(HeaderList.IndexOf("buyer-email"))
            CustomerName = Cols(HeaderList.IndexOf("buyer-name"))
            ReceiverName = Cols(HeaderList.IndexOf("recipient-name"))
            Address1 = Cols(HeaderList.IndexOf("ship-address-1"))
            Address2 = Cols(HeaderList.IndexOf("ship-address-2"))
            Address3 = Cols(HeaderList.IndexOf("ship-address-3"))
            City = Cols(HeaderList.IndexOf("ship-city"))
            Pref = Cols(HeaderList.IndexOf("ship-state"))
            Post = Cols(HeaderList.IndexOf("ship-postal-code"))
            Country = Cols(HeaderList.IndexOf("ship-country"))

            ' Phone numbers are not read from the line; both are set to empty.
            buyer_phone_number = ""
            ship_phone_number = ""
                ' Unlike the other dates, reporting-date is converted without an IsDate check. The
                ' cell must therefore hold a date, or CDate throws and no record is created.
                reporting_date = CDate(Cols(HeaderList.IndexOf("reporting-date")))
                ' IIf turns an empty discount cell into 0, and any other text is converted to
                ' Integer on assignment, e.g. "-50" becomes -50. Non-numeric text throws. IIf
                ' evaluates both arguments, so the second lookup runs even for an empty cell.
                PrmPrice = IIf(Cols(HeaderList.IndexOf("item-promotion-discount")) = "", 0, Cols(HeaderList.IndexOf("item-promotion-discount")))
                PrmShippingPrice = IIf(Cols(HeaderList.IndexOf("ship-promotion-discount")) = "", 0, Cols(HeaderList.IndexOf("ship-promotion-discount")))


                ' ScheduleStartDate is set only when the line has more than 48 columns, the
                ' header names the column and its cell holds a date. Otherwise it keeps the
                ' DateTime default.
                If Cols.Length > 48 Then
                    If HeaderList.IndexOf("scheduled-delivery-start-date") >= 0 Then
                        If IsDate(Cols(HeaderList.IndexOf("scheduled-delivery-start-date"))) Then
                            Me.ScheduleStartDate = CDate(Cols(HeaderList.IndexOf("scheduled-delivery-start-date")))
                        End If
                    End If
                End If
                ' The end date follows the same rule as the start date but needs more than 49
                ' cells.
                If Cols.Length > 49 Then
                    If HeaderList.IndexOf("scheduled-delivery-end-date") >= 0 Then
                        If IsDate(Cols(HeaderList.IndexOf("scheduled-delivery-end-date"))) Then
                            Me.ScheduleEndDate = CDate(Cols(HeaderList.IndexOf("scheduled-delivery-end-date")))
                        End If
                    End If
                End If
        Else
            'OrderStatus	AmazonOrderId	AmazonOrderItemId	OrderDate	OrderPaymentDate	OrderReportDate	PromiseDeliveryDate	DaysPastPromiseDate	BuyerEmail	BuyerName	PaymentMethod	
            'ステータス	注文ID	注文商品ID	注文受付日	トランザクションID	商品名	出品ID	SKU	価格	配送料	購入数	合計	注文確定日	バッチID	購入者のEメール	購入者の名前	受取人	お届け先1	お届け先2	お届け先3	市町村	都道府県	郵便番号	国	コメント	UPC
            Me.Status = Cols(HeaderList.IndexOf("ステータス"))
            ' This layout reads each field by its Japanese header name, so every name looked up
            ' here, starting with ステータス for Status, must be present in HeaderList.
            OrderID = Cols(HeaderList.IndexOf("注文ID"))
            OrderGoodsID = Cols(HeaderList.IndexOf("注文商品ID"))
            ' Both dates are converted by UtilSymeren.ConvertDate without an IsDate check, unlike
            ' the other branch.
            OrderReceptDate = UtilSymeren.ConvertDate(Cols(HeaderList.IndexOf("注文受付日")))
            TransactionID = Cols(HeaderList.IndexOf("トランザクションID"))
            GoodsName = Cols(HeaderList.IndexOf("商品名"))
            SyuppinID = Cols(HeaderList.IndexOf("出品ID"))
            SKU = Cols(HeaderList.IndexOf("SKU"))
            If IsNumeric(Cols(HeaderList.IndexOf("価格"))) Then
                Price = CInt(Cols(HeaderList.IndexOf("価格")))
            End If
            If IsNumeric(Cols(HeaderList.IndexOf("配送料"))) Then
                ShippingPrice = CInt(Cols(HeaderList.IndexOf("配送料")))
            End If
            If IsNumeric(Cols(HeaderList.IndexOf("購入数"))) Then
                Count = CInt(Cols(HeaderList.IndexOf("購入数")))
            End If
            ' Sum is filled only in this layout, from the 合計 column, and only when the cell is
            ' numeric.
            If IsNumeric(Cols(HeaderList.IndexOf("合計"))) Then
                Sum = CInt(Cols(HeaderList.IndexOf("合計")))
            End If
            OrderDefineDate = UtilSymeren.ConvertDate(Cols(HeaderList.IndexOf("注文確定日")))
            BatchID = Cols(HeaderList.IndexOf("バッチID"))
            EMail = Cols(HeaderList.IndexOf("購入者のEメール"))
            CustomerName = Cols(HeaderList.IndexOf("購入者の名前"))
            ReceiverName = Cols(HeaderList.IndexOf("受取人"))
            Address1 = Cols(HeaderList.IndexOf("お届け先1"))
            Address2 = Cols(HeaderList.IndexOf("お届け先2"))
            Address3 = Cols(HeaderList.IndexOf("お届け先3"))
            City = Cols(HeaderList.IndexOf("市町村"))
            Pref = Cols(HeaderList.IndexOf("都道府県"))
            Post = Cols(HeaderList.IndexOf("郵便番号"))
            Country = Cols(HeaderList.IndexOf("国"))
            Comment = Cols(HeaderList.IndexOf("コメント"))
            UPC = Cols(HeaderList.IndexOf("UPC"))

            ' As in the other branch, both phone numbers start empty. This layout also leaves Tax,
            ' ShippingTax, PrmPrice, PrmShippingPrice, reporting_date and the schedule dates at
            ' their defaults.
            buyer_phone_number = ""
            ship_phone_number = ""
        End If


    End Sub

    '追加や修正時にはこの列はあてにしない
    Public OrderID As String
    Public OrderGoodsID As String
    ''' <summary>
    ''' Set from purchase-date in the English layout or 注文受付日 in the Japanese layout.
    ''' </summary>
    Public OrderReceptDate As DateTime
    Public GoodsName As String
    Public SKU As String
    Public Price As Integer
    Public Tax As Integer
    Public ShippingPrice As Integer
    Public ShippingTax As Integer
    Public Count As Integer
    ''' <summary>
    ''' Set from payments-date or 注文確定日, and carried over by the copy constructor.
    ''' </summary>
    Public OrderDefineDate As DateTime
    Public EMail As String
    Public CustomerName As String
    Public ReceiverName As String
    Public Address1 As String
    Public Address2 As String
    Public Address3 As String
    Public City As String
    Public Pref As String
    Public Post As String
    Public Country As String
    ''' <summary>
    ''' Read from the discount columns only in the 48-plus-cell layout, and not copied by the copy
    ''' constructor.
    ''' </summary>
    Public PrmPrice As Integer
    Public PrmShippingPrice As Integer
    Public PrmData As String
    Public CODShippingPrice As Integer
    Public CODShippingTax As Integer


    ''' <summary>
    ''' Within this class, only ScheduleStartDate and ScheduleEndDate are read from a report line.
    ''' isScheduled and isExpedited are only copied from another record, and CODCollectibleAmount,
    ''' AlreadyPaid, isPrime and ShipServiceLevel are never assigned here.
    ''' </summary>
    Public isScheduled As Boolean
    Public ScheduleStartDate As DateTime
    Public ScheduleEndDate As DateTime
    Public isExpedited As Boolean
    Public CODCollectibleAmount As Integer
    Public AlreadyPaid As Integer '代済
    Public isPrime As Boolean
    Public ShipServiceLevel As String

    '以下追加項目（編集モードとかするのやすくい必要ない
    Public BatchID As String
    ''' <summary>
    ''' Only the Japanese layout fills Sum. TaxSum is never read from a line and only travels
    ''' through the copy constructor.
    ''' </summary>
    Public Sum As Integer 'トータル
    Public TaxSum As Integer 'トータル
    Public TransactionID As String '道数のみ
    Public SyuppinID As String '道数のみ
    '国内外CH
    Public Status As String 'amazonOrderStatus

    Public Comment As String
    Public UPC As String
    Public buyer_phone_number As String
    Public ship_phone_number As String

    ''' <summary>
    ''' Zeroed by the blank constructor and copied by the copy constructor, but never read from a
    ''' report line.
    ''' </summary>
    Public Commission As Integer

    ''' <summary>
    ''' Set only by the 48-plus-cell layout, which requires its reporting-date cell to hold a date.
    ''' </summary>
    Public reporting_date As DateTime

End Class
End Namespace
