' Two data holders for a listing tool. GoodsRegist carries one item's listing values. Its first
' constructor copies them from a Goods object, and it keeps extra notes as "key:value" lines in a
' single string. It also derives an FBA flag from its Media text. GoodsOtherSeller gathers what is
' known about competing offers for one product: offer counts by condition group, the seller list,
' cart offers and paging state, mostly in public fields that callers fill in. Only the Yobi
' helpers and the Media/isFBA pair share state, so they must be changed together.
Namespace Symeren
''' <summary>
''' Listing record for one item: price, stock, condition, notes, fulfilment channel and
''' hazardous-goods fields. Condition holds the raw code; getSymerenCondition converts it to the
''' tool's own grade.
''' </summary>
Public Class GoodsRegist

    ''' <summary>
    ''' Maps the raw Condition code to the grade scale 1 to 6 through one Select Case. Codes 1 to 4
    ''' and 5 to 8 are two parallel runs that land on the same grades, so code 6 gives 4, the same
    ''' as code 2. Code 11 gives 1 and code 10 gives 2.
    ''' </summary>
    Public Function getSymerenCondition() As Integer


        ' Default grade for any code the Select does not list, such as 0, 9 or a negative value.
        ' It equals the grade for codes 3 and 7, so a caller cannot tell an unknown code from
        ' those two.
        Dim result As Integer = 5 'Follow

        Select Case Me.intCondition
            Case 11
                result = 1 'Unused
            Case 10
                result = 2 'OpenBox
            Case 1, 5
                result = 3 'Excellent
            Case 2, 6
                result = 4 'VeryGood
            Case 3, 7
                result = 5 'Good
            Case 4, 8
                result = 6 'Acceptable


        End Select


        Return result


    End Function


    Private strProductId As String

    Private intExhibitPrice As Integer

    Private strSKU As String

    Private intCondition As Integer

    Private strComment As String

    Private intPurchasePrice As Integer

    Private intQuantity As Integer

    Private intAbroadShipping As Integer

    Private intCurrentPrice As Integer
    Private intExhibitRanking As Integer
    Private intExhibitQuantity As Integer


    ''' <summary>
    ''' First listing date. The constructor from Goods copies it as is; the other constructors leave
    ''' it at DateTime.MinValue.
    ''' </summary>
    Private datExhibitDate As DateTime

    Private intProcuctIdType As Integer

    ''' <summary>
    ''' Backs NotPriceChange and is stored exactly as that property receives it, so its meaning
    ''' follows the property rather than the field name.
    ''' </summary>
    Private bolChgPrice As Boolean

    Private strReserve As String


    Private datPriceUpDate As DateTime


    ''' <summary>
    ''' Written and read only through MyTotal and MyTotalFBA; nothing in this class computes them.
    ''' </summary>
    Private intMyTotal As Integer
    Private intMyTotalFBA As Integer

    Private intAmazonPoint As Integer
    Private intAmazonPointPercent As Integer


    Private strShipGroup As String

    ''' <summary>
    ''' Battery and hazardous-goods attributes are kept as raw strings with no parsing or range
    ''' checks. Numeric-looking values such as counts and weights stay text until some caller
    ''' converts them.
    ''' </summary>
    Private bolbatteries_required As Boolean
    Private bolare_batteries_included As Boolean
    Private strbattery_cell_composition As String
    Private strbattery_type As String
    Private strnumber_of_batteries As String
    Private strbattery_weight As String
    Private strnumber_of_lithium_ion_cells As String
    Private strnumber_of_lithium_metal_cells As String
    Private strlithium_battery_packaging As String
    Private strlithium_battery_energy_content As String
    Private strlithium_battery_weight As String
    Private strsupplier_declared_dg_hz_regulation As String
    Private strhazmat_united_nations_regulatory_id As String
    Private strsafety_data_sheet_url As String

    Private stritem_weight As String
    Private stritem_volume As String
    Private strflash_point As String
    Private strghs_classification_class As String

    ''' <summary>
    ''' Unit fields pair with the values declared above: item weight and volume, lithium battery
    ''' energy and weight, and battery weight. A value and its unit are set independently, so
    ''' callers must keep the two consistent.
    ''' </summary>
    Private stritem_weight_unit_of_measure As String
    Private stritem_volume_unit_of_measure As String
    Private strlithium_battery_energy_content_unit_of_measure As String
    Private strlithium_battery_weight_unit_of_measure As String
    Private strbattery_weight_unit_of_measure As String


    Public Property MyTotal As Integer
        Set(value As Integer)
            Me.intMyTotal = value
        End Set
        Get
            Return intMyTotal
        End Get
    End Property
    Public Property MyTotalFBA As Integer
        Set(value As Integer)
            Me.intMyTotalFBA = value
        End Set
        Get
            Return intMyTotalFBA
        End Get
    End Property
    Public Property ProductId As String
        Set(value As String)
            Me.strProductId = value
        End Set
        Get
            Return strProductId
        End Get
    End Property

    '1個の出品単価
    Public Property ExhibitPrice As Integer
        Set(value As Integer)
            Me.intExhibitPrice = value
        End Set
        Get
            Return intExhibitPrice
        End Get
    End Property

    'SKU
    Public Property SKU As String
        Set(value As String)
            Me.strSKU = value
        End Set
        Get
            Return strSKU
        End Get
    End Property

    '商品状態
    Public Property Condition As Integer
        Set(value As Integer)
            Me.intCondition = value
        End Set
        Get
            Return intCondition
        End Get
    End Property


    '商品コメント(英文：Description)
    Public Property Comment As String
        Set(value As String)
            Me.strComment = value
        End Set
        Get
            Return strComment
        End Get
    End Property

    '仕入れ価格
    Public Property PurchasePrice As Integer
        Set(value As Integer)
            Me.intPurchasePrice = value
        End Set
        Get
            Return intPurchasePrice
        End Get
    End Property

    '在庫
    Public Property Quantity As Integer
        Set(value As Integer)
            Me.intQuantity = value
        End Set
        Get
            Return intQuantity
        End Get
    End Property

    '海外送料
    Public Property AbroadShipping As Integer
        Set(value As Integer)
            Me.intAbroadShipping = value
        End Set
        Get
            Return intAbroadShipping
        End Get
    End Property

    '1個の現在価格
    Public Property CurrentPrice As Integer
        Set(value As Integer)
            Me.intCurrentPrice = value
        End Set
        Get
            Return intCurrentPrice
        End Get
    End Property

    'ShipGroup
    Public Property ShipGroup As String
        Set(value As String)
            Me.strShipGroup = value
        End Set
        Get
            Return strShipGroup
        End Get
    End Property

    Dim _OriginalCurrentPrice As Integer
    ''' <summary>
    ''' The getter falls back to CurrentPrice while the stored value is 0. Worked example: with
    ''' CurrentPrice 1500 and nothing stored, it returns 1500. After it is set to 1200, it keeps
    ''' returning 1200 even if CurrentPrice later changes. Setting it to 0 cannot pin it at zero; it
    ''' goes back to tracking CurrentPrice.
    ''' </summary>
    Public Property OriginalCurrentPrice As Integer
        Get
            If _OriginalCurrentPrice = 0 Then Return Me.CurrentPrice
            Return _OriginalCurrentPrice
        End Get
        Set(value As Integer)
            Me._OriginalCurrentPrice = value
        End Set
    End Property

    '出品ランキング順
    Public Property ExhibitRanking As Integer
        Set(value As Integer)
            Me.intExhibitRanking = value
        End Set
        Get
            Return intExhibitRanking
        End Get
    End Property

    '出品順
    Public Property ExhibitQuantity As Integer
        Set(value As Integer)
            Me.intExhibitQuantity = value
        End Set
        Get
            Return intExhibitQuantity
        End Get
    End Property

    '出品日(初回)
    Public Property ExhibitDate As DateTime
        Set(value As DateTime)
            Me.datExhibitDate = value
        End Set
        Get
            Return datExhibitDate
        End Get
    End Property

    'ProcuctIdType
    Public Property ProuctIdType As Integer
        Set(value As Integer)
            Me.intProcuctIdType = value
        End Set
        Get
            Return intProcuctIdType
        End Get
    End Property


    '商品に対する価格変更の有無
    Public Property NotPriceChange As Boolean
        Set(value As Boolean)
            Me.bolChgPrice = value
        End Set
        Get
            Return bolChgPrice
        End Get
    End Property


    Public Property PriceUpDate As DateTime
        Set(value As DateTime)
            Me.datPriceUpDate = value
        End Set
        Get
            Return datPriceUpDate
        End Get
    End Property

    '商品に対する備考
    Public Property Reserve As String
        Set(value As String)
            Me.strReserve = value
        End Set
        Get
            Return strReserve
        End Get
    End Property

    Dim _LowPrice As Integer
    ''' <summary>
    ''' Lower and upper price bounds stored as given. Neither is checked against the other or
    ''' against CurrentPrice here.
    ''' </summary>
    Public Property LowPrice As Integer
        Get
            Return _LowPrice
        End Get
        Set(value As Integer)
            _LowPrice = value
        End Set
    End Property

    Dim _HighPrice As Integer
    Public Property HighPrice As Integer
        Get
            Return _HighPrice
        End Get
        Set(value As Integer)
            _HighPrice = value
        End Set
    End Property


    Dim _Yobi As String
    ''' <summary>
    ''' Holds notes as one "key:value" pair per line. addYobi and getYobi parse it on every call.
    ''' Assigning this property replaces every stored pair at once.
    ''' </summary>
    Public Property Yobi As String
        Get
            Return _Yobi
        End Get
        Set(value As String)
            _Yobi = value
        End Set
    End Property


    ''' <summary>
    ''' Inserts or updates one key. Both arguments are trimmed first, so a Nothing key or value
    ''' throws. Worked example: a store of "a:1" plus addYobi("b","2") becomes "a:1" CrLf "b:2". A
    ''' later addYobi("a","9") becomes "a:9" CrLf "b:2" CrLf, because the update path rebuilds the
    ''' text with a trailing line break.
    ''' </summary>
    Public Sub addYobi(ByVal Key As String, ByVal Value As String)

        Key = Key.Trim
        Value = Value.Trim

        ' Read as (_Yobi.Trim = "") = False, which is true when the store holds any non-whitespace
        ' text. A Nothing or whitespace-only store skips this block and is overwritten at the end.
        If Not _Yobi Is Nothing AndAlso _Yobi.Trim = "" = False Then

            ' Splitting on CR alone leaves the LF of each CrLf at the start of the next line. The
            ' Trim calls that follow strip it again.
            Dim arrYobiLine() As String = _Yobi.Split(vbCr)

            Dim bolfind As Boolean

            For intline As Integer = 0 To arrYobiLine.Length - 1

                ' The key is the text before the first colon, trimmed, so a value that contains
                ' colons does not disturb matching. A line with no colon uses its whole text as
                ' the key.
                If arrYobiLine(intline).Split(":")(0).Trim = Key Then

                    bolfind = True
                    arrYobiLine(intline) = Key & ":" & Value

                    ' Only the first matching line is replaced; later lines with the same key stay
                    ' unchanged.
                    Exit For

                End If

            Next

            If bolfind Then

                ' The rebuild trims every line, drops blank ones and ends each with CrLf. So an
                ' update normalises the whole store, not just the changed line.
                Dim bufferNewYobi As New Text.StringBuilder


                For Each yobiline As String In arrYobiLine
                    If yobiline.Trim.Length > 0 Then
                        bufferNewYobi.Append(yobiline.Trim & vbCrLf)
                    End If

                Next

                _Yobi = bufferNewYobi.ToString

            Else

                ' Trimming first keeps blank lines from piling up between appended pairs.
                _Yobi = _Yobi.Trim & vbCrLf & Key & ":" & Value

            End If


            Exit Sub


        End If


        ' Reached only for a Nothing or blank store; the result is a single pair with no trailing
        ' line break.
        _Yobi = Key & ":" & Value

    End Sub

    ''' <summary>
    ''' Looks up the first line whose trimmed key equals the trimmed argument. A Nothing store
    ''' compares equal to "" under VB string rules, so it returns "" without parsing. A missing key
    ''' also returns "", which looks the same as a key stored with an empty value.
    ''' </summary>
    Public Function getYobi(ByVal key As String) As String

        If _Yobi = "" Then Return ""

        Dim arrYobiLine() As String = _Yobi.Split(vbCr)
        ' Assigned only inside the loop when a key matches; the bolFind check below covers the
        ' not-found case.
        Dim returnValue As String

        Dim bolFind As Boolean

        For Each Line As String In arrYobiLine

            If Line.Split(":")(0).Trim = key.Trim Then
                bolFind = True
                ' All text after the first colon is returned, and it is not trimmed. A value
                ' stored as "12:30" comes back as "12:30". A matching line with no colon throws
                ' here.
                returnValue = Line.Split(New Char() {":"c}, 2)(1)
                Exit For
            End If

        Next

        If bolFind = False Then Return ""

        Return returnValue

    End Function
    ''' <summary>
    ''' Never yields Nothing, so isFBA can call Contains without its own null check.
    ''' </summary>
    Public Property Media As String
        Get
            Return IIf(_Media IsNot Nothing, _Media, "")
        End Get
        Set(value As String)
            _Media = value
        End Set
    End Property

    ''' <summary>
    ''' True when Media contains "FBA" anywhere, matched case-sensitively, so any media text holding
    ''' that substring counts. Setting True overwrites Media with "FBA". Setting False clears Media
    ''' entirely, dropping any other text it held.
    ''' </summary>
    Public Property isFBA As Boolean
        Get
            Return IIf(Me.Media.Contains("FBA"), True, False)
        End Get
        Set(value As Boolean)
            If value Then
                Me.Media = "FBA"
            Else
                Me.Media = ""
            End If
        End Set
    End Property


    Dim _Media As String

    Public Property batteries_required As Boolean
        Get
            Return bolbatteries_required
        End Get
        Set(value As Boolean)
            bolbatteries_required = value
        End Set
    End Property

    Public Property are_batteries_included As Boolean
        Get
            Return bolare_batteries_included
        End Get
        Set(value As Boolean)
            bolare_batteries_included = value
        End Set
    End Property

    Public Property battery_cell_composition As String
        Get
            Return strbattery_cell_composition
        End Get
        Set(value As String)
            strbattery_cell_composition = value
        End Set
    End Property

    Public Property battery_type As String
        Get
            Return strbattery_type
        End Get
        Set(value As String)
            strbattery_type = value
        End Set
    End Property

    Public Property number_of_batteries As String
        Get
            Return strnumber_of_batteries
        End Get
        Set(value As String)
            strnumber_of_batteries = value
        End Set
    End Property

    Public Property battery_weight As String
        Get
            Return strbattery_weight
        End Get
        Set(value As String)
            strbattery_weight = value
        End Set
    End Property

    Public Property number_of_lithium_ion_cells As String
        Get
            Return strnumber_of_lithium_ion_cells
        End Get
        Set(value As String)
            strnumber_of_lithium_ion_cells = value
        End Set
    End Property

    Public Property number_of_lithium_metal_cells As String
        Get
            Return strnumber_of_lithium_metal_cells
        End Get
        Set(value As String)
            strnumber_of_lithium_metal_cells = value
        End Set
    End Property

    Public Property lithium_battery_packaging As String
        Get
            Return strlithium_battery_packaging
        End Get
        Set(value As String)
            strlithium_battery_packaging = value
        End Set
    End Property

    Public Property lithium_battery_energy_content As String
        Get
            Return strlithium_battery_energy_content
        End Get
        Set(value As String)
            strlithium_battery_energy_content = value
        End Set
    End Property

    Public Property lithium_battery_weight As String
        Get
            Return strlithium_battery_weight
        End Get
        Set(value As String)
            strlithium_battery_weight = value
        End Set
    End Property

    Public Property supplier_declared_dg_hz_regulation As String
        Get
            Return strsupplier_declared_dg_hz_regulation
        End Get
        Set(value As String)
            strsupplier_declared_dg_hz_regulation = value
        End Set
    End Property

    Public Property hazmat_united_nations_regulatory_id As String
        Get
            Return strhazmat_united_nations_regulatory_id
        End Get
        Set(value As String)
            strhazmat_united_nations_regulatory_id = value
        End Set
    End Property

    Public Property safety_data_sheet_url As String
        Get
            Return strsafety_data_sheet_url
        End Get
        Set(value As String)
            strsafety_data_sheet_url = value
        End Set
    End Property

    Public Property item_weight As String
        Get
            Return stritem_weight
        End Get
        Set(value As String)
            stritem_weight = value
        End Set
    End Property

    Public Property item_volume As String
        Get
            Return stritem_volume
        End Get
        Set(value As String)
            stritem_volume = value
        End Set
    End Property

    Public Property flash_point As String
        Get
            Return strflash_point
        End Get
        Set(value As String)
            strflash_point = value
        End Set
    End Property

    Public Property ghs_classification_class As String
        Get
            Return strghs_classification_class
        End Get
        Set(value As String)
            strghs_classification_class = value
        End Set
    End Property

    Public Property item_weight_unit_of_measure As String
        Get
            Return stritem_weight_unit_of_measure
        End Get
        Set(value As String)
            stritem_weight_unit_of_measure = value
        End Set
    End Property

    Public Property item_volume_unit_of_measure As String
        Get
            Return stritem_volume_unit_of_measure
        End Get
        Set(value As String)
            stritem_volume_unit_of_measure = value
        End Set
    End Property

    Public Property lithium_battery_energy_content_unit_of_measure As String
        Get
            Return strlithium_battery_energy_content_unit_of_measure
        End Get
        Set(value As String)
            strlithium_battery_energy_content_unit_of_measure = value
        End Set
    End Property

    Public Property lithium_battery_weight_unit_of_measure As String
        Get
            Return strlithium_battery_weight_unit_of_measure
        End Get
        Set(value As String)
            strlithium_battery_weight_unit_of_measure = value
        End Set
    End Property

    Public Property battery_weight_unit_of_measure As String
        Get
            Return strbattery_weight_unit_of_measure
        End Get
        Set(value As String)
            strbattery_weight_unit_of_measure = value
        End Set
    End Property

    ''' <summary>
    ''' Copies listing values from a Goods object. OverSeaShip feeds AbroadShipping. ExhibitQuantity
    ''' is reset to 0 rather than copied. Fields with no matching assignment here keep their
    ''' defaults: ShipGroup, ExhibitRanking, Reserve, MyTotal, the stored OriginalCurrentPrice and
    ''' all battery, hazardous-goods and unit fields.
    ''' </summary>
    Sub New(ByVal objGoods As Goods)
        With objGoods
            Me.strProductId = .ProductId
            Me.intExhibitPrice = .ExhibitPrice
            Me.strSKU = .SKU
            Me.intCondition = .Condition
            Me.strComment = .Comment
            Me.intPurchasePrice = .PurchasePrice
            Me.intQuantity = .Quantity
            Me.AbroadShipping = .OverSeaShip
            Me.CurrentPrice = .CurrentPrice
            Me.ExhibitPrice = .ExhibitPrice
            Me.intExhibitQuantity = 0

            Me.datExhibitDate = .ExhibitDate
            Me.intProcuctIdType = .ProductIdType

            Me.bolChgPrice = .NotPriceChange
            Me.PriceUpDate = .PriceUpDate
            Me.LowPrice = .LowPrice
            Me.HighPrice = .HighPrice
            Me.Yobi = .Yobi
            ' Goes through the property setter, so a Nothing Media from Goods is stored as Nothing
            ' but read back as "".
            Me.Media = .Media

        End With
    End Sub

    ''' <summary>
    ''' Sets only the condition code and the media flag. When isFBA is False, Media stays Nothing
    ''' and reads as "". Every other field keeps its default.
    ''' </summary>
    Sub New(ByVal condition As Integer, isFBA As Boolean)
        Me.intCondition = condition
        If isFBA Then
            Me.Media = "FBA"
        End If
    End Sub

    ''' <summary>
    ''' All fields keep their defaults. Yobi starts as Nothing, which addYobi treats as an empty
    ''' store.
    ''' </summary>
    Sub New()

    End Sub


End Class

''' <summary>
''' Result of looking up competing offers for one product. Counts per condition group, the seller
''' list and cart offers sit beside error and status fields that callers set.
''' </summary>
Public Class GoodsOtherSeller

#Region "メンバ"
    Private intUsedQuantity As Integer
    Private intCollectorQuantity As Integer
    Private intNewQuantity As Integer
    ''' <summary>
    ''' Only the parameterless constructor creates a fresh list. The other constructors keep the
    ''' caller's list object, which may be Nothing, so later changes through either reference show
    ''' in both.
    ''' </summary>
    Private listOtherSellers As List(Of OtherSeller)

#End Region

    Public OutLine As GoodsOutline
    Public isFBAGet As Boolean
    ''' <summary>
    ''' Paging state for the offer lookup; nothing in this class advances or checks it.
    ''' </summary>
    Public TotalOfferPage As Integer
    Public NowPage As Integer

    Public isbelongsToRequester As Boolean

    ''' <summary>
    ''' Cart offers for the new and used groups. They stay Nothing until a caller assigns them, so
    ''' readers must check before use.
    ''' </summary>
    Public CartNew As OtherSeller
    Public CartUsed As OtherSeller

    Public AnyQuantity As Integer

    Public SalesRank1 As Integer
    Public ProductCategoryId1 As String
    Public ShippingPrice As Integer
    Public count As Integer

    Public CartNewMark As String
    Public CartUsedMark As String

    ''' <summary>
    ''' Error flag and status text for the lookup, together with the product code they refer to.
    ''' They are set by callers and not read in this class.
    ''' </summary>
    Public isGetError As Boolean
    Public GetLowestOfferListingsForASINStatus As String
    Public AmazonAsin As String



    ''' <summary>
    ''' Stores the three counts and the seller list, and attaches the product outline.
    ''' </summary>
    Sub New(ByVal vintUsedQuantity As Integer, vintCollectorQuantity As Integer,
                   vintNewQuantity As Integer, ByVal vlistOtherSellers As List(Of OtherSeller), ByVal _outline As GoodsOutline)

        Me.intUsedQuantity = vintUsedQuantity
        Me.intCollectorQuantity = vintCollectorQuantity
        Me.intNewQuantity = vintNewQuantity
        Me.listOtherSellers = vlistOtherSellers

        Me.OutLine = _outline

    End Sub
    ''' <summary>
    ''' Same as the overload above, but OutLine stays Nothing.
    ''' </summary>
    Sub New(ByVal vintUsedQuantity As Integer, vintCollectorQuantity As Integer,
                   vintNewQuantity As Integer, ByVal vlistOtherSellers As List(Of OtherSeller))

        Me.intUsedQuantity = vintUsedQuantity
        Me.intCollectorQuantity = vintCollectorQuantity
        Me.intNewQuantity = vintNewQuantity
        Me.listOtherSellers = vlistOtherSellers

    End Sub
    Sub New()
        Me.listOtherSellers = New List(Of OtherSeller)
    End Sub

    Public Property UsedQuantity As Integer
        Get
            Return Me.intUsedQuantity
        End Get
        Set(value As Integer)
            Me.intUsedQuantity = value
        End Set
    End Property


    Public Property CollectorQuantity As Integer
        Get
            Return Me.intCollectorQuantity
        End Get
        Set(value As Integer)
            Me.intCollectorQuantity = value
        End Set
    End Property

    Public Property NewQuantity As Integer
        Get
            Return Me.intNewQuantity
        End Get
        Set(value As Integer)
            Me.intNewQuantity = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy; callers that add or remove sellers change this object's
    ''' state directly.
    ''' </summary>
    Public Property OtherSellers As List(Of OtherSeller)
        Get
            Return Me.listOtherSellers
        End Get
        Set(value As List(Of OtherSeller))
            Me.listOtherSellers = value
        End Set
    End Property

End Class

End Namespace
