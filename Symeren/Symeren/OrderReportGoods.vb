' Holds one ordered item for a report and renders it as labelled Japanese text or as a
' tab-separated line. An instance is built either from an OrderByReport record, with its goods
' data looked up by SKU, or by parsing a line in the same column order that ToCSV writes. ToString
' sums the promotion amounts packed in PrmData and picks one of three layouts from Commission, Sum
' and Parameters.isSPAPI. ToCSV and the string constructor together round-trip columns 0 to 21;
' fields outside that list, such as TaxSum, ShipDate and isPrime, are lost on that path.
Namespace Symeren
Public Class OrderReportGoods
    Public GoodsName As String
    Public OrderGoodsID As String
    Public SyuppinID As String
    Public SKU As String
    Public Price As Integer
    Public ShippingPrice As Integer
    Public Count As Integer
    Public Sum As Integer
    Public TaxSum As Integer
    Public OrderDefineDate As Date
    Public ASIN As String
    Public Commission As Integer
    Public Siire As Integer
    Public SyuppinnBi As Date
    Public SyuppinnPrice As Integer
    Public SyuppinnRanking As Integer
    Public CurrentRanking As Integer
    Public TrackingNumber As String
    Public Method As String
    Public CarrierName As String
    Public ShipDate As Date
    Public PrmPrice As Integer
    Public PrmShippingPrice As Integer
    Public PrmData As String
    Public Horyu As String
    Public CODShippingPrice As Integer
    Public CODShippingTax As Integer
    Public ScheduleStartDate As Date
    Public ScheduleEndDate As Date
    Public CODCollectibleAmount As Integer
    Public AlreadyPaid As Integer
    Public isExpedited As Boolean
    Public isPrime As Boolean
    Public ShipServiceLevel As String

    ''' <summary>
    ''' Copies the order fields, then fills ASIN, purchase price, exhibit date, exhibit price and
    ''' both rankings from the Goods record found by SKU. SKU must be assigned before the lookup.
    ''' TrackingNumber, Method, CarrierName, ShipDate and Horyu are not set here and keep their
    ''' defaults.
    ''' </summary>
    Public Sub New(OrderR As OrderByReport)
        Me.OrderGoodsID = OrderR.OrderGoodsID
        Me.GoodsName = OrderR.GoodsName
        Me.SyuppinID = OrderR.SyuppinID
        Me.SKU = OrderR.SKU
        Me.Price = OrderR.Price
        Me.ShippingPrice = OrderR.ShippingPrice
        Me.Count = OrderR.Count
        Me.Sum = OrderR.Sum
        Me.TaxSum = OrderR.TaxSum
        Me.OrderDefineDate = OrderR.OrderDefineDate
        Me.Commission = OrderR.Commission
        Dim gd As Goods
        gd = DataBase.dbGoods.getGoodsBySKU(Me.SKU)
        Me.ASIN = gd.ProductId
        ' CInt rounds half to even, so a purchase price of 2.5 becomes 2 and 3.5 becomes 4.
        Me.Siire = CInt(gd.PurchasePrice)
        Me.SyuppinnBi = gd.ExhibitDate
        Me.SyuppinnPrice = gd.ExhibitPrice
        Me.SyuppinnRanking = gd.ExhibitRanking
        Me.CurrentRanking = gd.CurrentRanking
        Me.PrmPrice = OrderR.PrmPrice
        Me.PrmShippingPrice = OrderR.PrmShippingPrice
        Me.PrmData = OrderR.PrmData
        Me.CODShippingPrice = OrderR.CODShippingPrice
        Me.CODShippingTax = OrderR.CODShippingTax
        Me.ScheduleStartDate = OrderR.ScheduleStartDate
        Me.ScheduleEndDate = OrderR.ScheduleEndDate
        Me.CODCollectibleAmount = OrderR.CODCollectibleAmount
        Me.AlreadyPaid = OrderR.AlreadyPaid
        Me.isExpedited = OrderR.isExpedited
        Me.isPrime = OrderR.isPrime
        Me.ShipServiceLevel = OrderR.ShipServiceLevel
    End Sub

    ''' <summary>
    ''' Parses a tab-separated line in ToCSV's column order. Columns 0 to 9 are read only when there
    ''' are at least ten columns, and they are converted without checks, so non-numeric or non-date
    ''' text there throws. Each later column is optional, so a shorter line leaves the remaining
    ''' fields at their defaults.
    ''' </summary>
    Public Sub New(CSV As String)
        Dim cols As String() = CSV.Split(vbTab)
        If cols.Length > 9 Then
            ' Only the goods name is trimmed; the other text columns are kept as they are.
            GoodsName = cols(0).Trim()
            OrderGoodsID = cols(1)
            SyuppinID = cols(2)
            SKU = cols(3)
            Price = CInt(cols(4))
            ShippingPrice = CInt(cols(5))
            Count = CInt(cols(6))
            Sum = CInt(cols(7))
            OrderDefineDate = CDate(cols(8))
            ASIN = cols(9)
        End If
        If cols.Length > 10 Then
            Commission = CInt(cols(10))
        End If
        If cols.Length > 11 Then
            ' Columns 11 to 15 are converted only when IsNumeric or IsDate accepts them, so an
            ' empty column leaves the field at 0 or the default Date.
            If IsNumeric(cols(11)) Then
                Siire = CInt(cols(11))
            End If
        End If
        If cols.Length > 12 Then
            If IsDate(cols(12)) Then
                SyuppinnBi = CDate(cols(12))
            End If
        End If
        If cols.Length > 13 Then
            If IsNumeric(cols(13)) Then
                SyuppinnPrice = CInt(cols(13))
            End If
        End If
        If cols.Length > 14 Then
            If IsNumeric(cols(14)) Then
                SyuppinnRanking = CInt(cols(14))
            End If
        End If
        If cols.Length > 15 Then
            If IsNumeric(cols(15)) Then
                CurrentRanking = CInt(cols(15))
            End If
        End If
        If cols.Length > 16 Then
            If Not cols(16) Is Nothing Then
                PrmData = cols(16)
            End If
        End If
        If cols.Length > 17 Then
            If IsNumeric(cols(17)) Then
                CODShippingPrice = CInt(cols(17))
            End If
        End If
        If cols.Length > 18 Then
            If IsDate(cols(18)) Then
                ScheduleStartDate = CDate(cols(18))
            End If
        End If
        If cols.Length > 19 Then
            If IsDate(cols(19)) Then
                ScheduleEndDate = CDate(cols(19))
            End If
        End If
        ' Unlike columns 11 to 19, columns 20 and 21 are passed to CInt without a numeric test, so
        ' empty or non-numeric text in them throws.
        If cols.Length > 20 Then
            If Not cols(20) Is Nothing Then
                CODCollectibleAmount = CInt(cols(20))
            End If
        End If
        If cols.Length > 21 Then
            If Not cols(21) Is Nothing Then
                AlreadyPaid = CInt(cols(21))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a multi-line label/value listing in one of three layouts: no commission or total when
    ''' Commission and Sum are both 0; a commission line when Parameters.isSPAPI is set; otherwise
    ''' the listing ID and a computed total.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim promotion As Integer
        ' PrmData holds segments separated by "区". In each segment, "Principal" and "Shipping" are
        ' turned into commas, and fields 1 and 2 are added. For example,
        ' "xPrincipal-100Shipping-50" becomes "x,-100,-50" and adds -150. Empty segments, such as
        ' one after a trailing separator, are skipped. A non-empty segment without both markers
        ' throws.
        If Not PrmData Is Nothing Then
            For Each pdata As String In PrmData.Split("区")
                If pdata <> "" Then
                    pdata = pdata.Replace("Principal", ",").Replace("Shipping", ",")
                    promotion += CInt(pdata.Split(",")(1)) + CInt(pdata.Split(",")(2))
                End If
            Next
        End If
        ' A delivery window line appears only when ScheduleStartDate's current-culture text
        ' differs from the literal shown, which is how an unset Date is detected. An unset exhibit
        ' date compares equal to CDate("12:00:00 AM"), the default Date, and prints blank. A rank
        ' of 0, -1, 2000000, 3000000 or 5000000 also prints blank.
        If Commission = 0 AndAlso Sum = 0 Then
            ' IIf evaluates both of its branches, so every argument expression here is computed
            ' even when its line is left out.
            Return "商品名　　　　　　　　" & GoodsName & vbCrLf _
            & "注文商品ID　　　　　　" & OrderGoodsID & vbCrLf _
            & "ＳＫＵ　　　　　　　　" & SKU & vbCrLf _
            & "価格　　　　　　　　　" & Price & vbCrLf _
            & "配送料　　　　　　　　" & ShippingPrice & vbCrLf _
            & "購入数　　　　　　　　" & Count & vbCrLf _
            & IIf(CODShippingPrice > 0, "代引き手数料　　　　　" & CODShippingPrice & vbCrLf, "") _
            & IIf(CODCollectibleAmount > 0, "代引き回収金額　　　　" & CODCollectibleAmount & vbCrLf, "") _
            & IIf(promotion <> 0, "プロモーション値引総額" & promotion & vbCrLf, "") _
            & IIf(ScheduleStartDate.ToString <> "0001/01/01 0:00:00", "お届け日時指定　時間帯　" & ScheduleStartDate.ToString & "　～　" & ScheduleEndDate.ToString & vbCrLf, "") _
            & "注文確定日　　　　　　" & OrderDefineDate & vbCrLf _
            & "ASIN(ISBN)　　　　　　" & ASIN & vbCrLf _
            & "仕入れ価格　　　　　　" & Siire & vbCrLf _
            & "出品日　　　　　　　　" & IIf(SyuppinnBi = CDate("12:00:00 AM"), "", SyuppinnBi.ToLongDateString) & vbCrLf _
            & "出品価格　　　　　　　" & IIf(SyuppinnPrice = 0, "", SyuppinnPrice) & vbCrLf _
            & "出品時ランキング　　　" & IIf(SyuppinnRanking = 0 Or SyuppinnRanking = -1 Or SyuppinnRanking = 2000000 Or SyuppinnRanking = 3000000 Or SyuppinnRanking = 5000000, "", SyuppinnRanking) & vbCrLf _
            & "現在ランキング　　　　" & IIf(CurrentRanking = 0 Or CurrentRanking = -1 Or CurrentRanking = 2000000 Or CurrentRanking = 3000000 Or CurrentRanking = 5000000, "", CurrentRanking)
        Else
            ' This layout adds the commission line but has no listing ID and no total.
            If Parameters.isSPAPI Then
                Return "商品名　　　　　　　　" & GoodsName & vbCrLf _
            & "注文商品ID　　　　　　" & OrderGoodsID & vbCrLf _
            & "ＳＫＵ　　　　　　　　" & SKU & vbCrLf _
            & "価格　　　　　　　　　" & Price & vbCrLf _
            & "配送料　　　　　　　　" & ShippingPrice & vbCrLf _
            & "購入数　　　　　　　　" & Count & vbCrLf _
            & IIf(CODShippingPrice > 0, "代引き手数料　　　　　" & CODShippingPrice & vbCrLf, "") _
            & IIf(CODCollectibleAmount > 0, "代引き回収金額　　　　" & CODCollectibleAmount & vbCrLf, "") _
            & IIf(promotion <> 0, "プロモーション値引総額" & promotion & vbCrLf, "") _
            & IIf(ScheduleStartDate.ToString <> "0001/01/01 0:00:00", "お届け日時指定　時間帯　" & ScheduleStartDate.ToString & "　～　" & ScheduleEndDate.ToString & vbCrLf, "") _
            & "Amazon手数料　　　　　" & Commission & vbCrLf _
            & "注文確定日　　　　　　" & OrderDefineDate & vbCrLf _
            & "ASIN(ISBN)　　　　　　" & ASIN & vbCrLf _
            & "仕入れ価格　　　　　　" & Siire & vbCrLf _
            & "出品日　　　　　　　　" & IIf(SyuppinnBi = CDate("12:00:00 AM"), "", SyuppinnBi.ToLongDateString) & vbCrLf _
            & "出品価格　　　　　　　" & IIf(SyuppinnPrice = 0, "", SyuppinnPrice) & vbCrLf _
            & "出品時ランキング　　　" & IIf(SyuppinnRanking = 0 Or SyuppinnRanking = -1 Or SyuppinnRanking = 2000000 Or SyuppinnRanking = 3000000 Or SyuppinnRanking = 5000000, "", SyuppinnRanking) & vbCrLf _
            & "現在ランキング　　　　" & IIf(CurrentRanking = 0 Or CurrentRanking = -1 Or CurrentRanking = 2000000 Or CurrentRanking = 3000000 Or CurrentRanking = 5000000, "", CurrentRanking)
            Else
                ' Total is Sum plus the promotion sum plus the cash-on-delivery fee. For example,
                ' Sum 2000, promotion -150 and fee 330 give 2180.
                Return "商品名　　　　　　　　" & GoodsName & vbCrLf _
            & "注文商品ID　　　　　　" & OrderGoodsID & vbCrLf _
            & "出品ＩＤ　　　　　　　" & SyuppinID & vbCrLf _
            & "ＳＫＵ　　　　　　　　" & SKU & vbCrLf _
            & "価格　　　　　　　　　" & Price & vbCrLf _
            & "配送料　　　　　　　　" & ShippingPrice & vbCrLf _
            & "購入数　　　　　　　　" & Count & vbCrLf _
            & IIf(CODShippingPrice > 0, "代引き手数料　　　　　" & CODShippingPrice & vbCrLf, "") _
            & IIf(CODCollectibleAmount > 0, "代引き回収金額　　　　" & CODCollectibleAmount & vbCrLf, "") _
            & IIf(promotion <> 0, "プロモーション値引総額" & promotion & vbCrLf, "") _
            & IIf(ScheduleStartDate.ToString <> "0001/01/01 0:00:00", "お届け日時指定　時間帯　" & ScheduleStartDate.ToString & "　～　" & ScheduleEndDate.ToString & vbCrLf, "") _
            & "合計　　　　　　　　　" & (Sum + promotion + CODShippingPrice) & vbCrLf _
            & "注文確定日　　　　　　" & OrderDefineDate & vbCrLf _
            & "ASIN(ISBN)　　　　　　" & ASIN & vbCrLf _
            & "仕入れ価格　　　　　　" & Siire & vbCrLf _
            & "出品日　　　　　　　　" & IIf(SyuppinnBi = CDate("12:00:00 AM"), "", SyuppinnBi.ToLongDateString) & vbCrLf _
            & "出品価格　　　　　　　" & IIf(SyuppinnPrice = 0, "", SyuppinnPrice) & vbCrLf _
            & "出品時ランキング　　　" & IIf(SyuppinnRanking = 0 Or SyuppinnRanking = -1 Or SyuppinnRanking = 2000000 Or SyuppinnRanking = 3000000 Or SyuppinnRanking = 5000000, "", SyuppinnRanking) & vbCrLf _
            & "現在ランキング　　　　" & IIf(CurrentRanking = 0 Or CurrentRanking = -1 Or CurrentRanking = 2000000 Or CurrentRanking = 3000000 Or CurrentRanking = 5000000, "", CurrentRanking)
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the 22 columns that the string constructor reads back, in the same order. Dates are
    ''' written with the current culture's default format and parsed back with CDate, so a reader in
    ''' a different culture may misread them. A tab inside any text field would shift every later
    ''' column.
    ''' </summary>
    Public Function ToCSV() As String
        Return GoodsName & vbTab _
            & OrderGoodsID & vbTab _
            & SyuppinID & vbTab _
            & SKU & vbTab _
            & Price & vbTab _
            & ShippingPrice & vbTab _
            & Count & vbTab _
            & Sum & vbTab _
            & OrderDefineDate & vbTab _
            & ASIN & vbTab _
            & Commission & vbTab _
            & Siire & vbTab _
            & SyuppinnBi & vbTab _
            & SyuppinnPrice & vbTab _
            & SyuppinnRanking & vbTab _
            & CurrentRanking & vbTab _
            & PrmData & vbTab _
            & CODShippingPrice & vbTab _
            & ScheduleStartDate & vbTab _
            & ScheduleEndDate & vbTab _
            & CODCollectibleAmount & vbTab _
            & AlreadyPaid
    End Function
End Class
End Namespace
