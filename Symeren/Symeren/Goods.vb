' Goods holds one inventory record: listing fields, prices, rankings, sale details, and a
' free-form Yobi text of "Key:Value" lines. The DataRow constructor loads a goods row and
' substitutes a fallback for each DBNull column. addDB and DS2addDB turn the fields back into an
' INSERT passed to WriteDB, and addDBbySell reduces or deletes the stock row before inserting a
' Quantity 0 copy for the sale. addYobi, delYobi and getYobi parse and rewrite the Yobi text, and
' Category, SalesCount, SyuppinCount, Seiyakuryo and Haisouryou are all derived from getYobi.
' Media is set to "FBA" on load when Yobi has an FNSKU entry.
Namespace Symeren
Public Class Goods
    ''' <summary>
    ''' Key of the goods row; the WHERE clause of the quantity update in addDBbySell uses it, while
    ''' the INSERTs leave it out and let the database assign it.
    ''' </summary>
    Private intGoodsID As Integer
    Private strTitle As String
    Private strSKU As String
    Private datExhibitDate As Date
    Private intPurchasePrice As Integer
    Private intCurrentPrice As Integer
    Private intExhibitPrice As Integer
    Private intExhibitRanking As Integer
    Private intCurrentRanking As Integer
    Private intCondition As Integer
    ''' <summary>
    ''' Read from and written to the Item-note column; the field name differs from its Comment
    ''' property.
    ''' </summary>
    Private strCommment As String
    Private strProductid As String
    ''' <summary>
    ''' Maps to the Will-Ship-Internationally column.
    ''' </summary>
    Private intOverSeaShip As Integer
    Private intCustomerID As Integer
    Private intProductIdType As Integer
    Private datPurchaseDay As Date
    Private datOrderMailSendDay As Date
    Private strExhibitId As String
    Private intSalesPrice As Integer
    ''' <summary>
    ''' Concatenated straight into the INSERTs, so the Boolean appears in the SQL as its string
    ''' form.
    ''' </summary>
    Private bolNotPriceChange As Boolean
    Private datPriceUpDate As Date

    ''' <summary>
    ''' Only exposed through the ProcRec properties: the constructor never fills them, and neither
    ''' the INSERTs nor clone carry them.
    ''' </summary>
    Private strProcRec1, strProcRec2, strProcRec3 As String
    Private strProcRec4, strProcRec5 As String

    'Add 2015/9/14
    Private bolQuantityChange As Boolean = True        '数量が変わるかどうかのフラグ

    'Add 2015/9/24
    Dim AmazonAsin As String

    'Add 2015/10/1 出品制限フラグ
    Private bolLimitOver As Boolean

    'Add 2019/1/13 比較調査中止フラグ
    Public strNoCompare As String

    'Add 2024/7/17
    Private bolbatteries_required As Boolean
    ''' <summary>
    ''' Like bolbatteries_required above, these battery and hazardous-goods values are held only in
    ''' memory here: the DataRow constructor does not read them, the INSERTs do not write them, and
    ''' clone does not copy them.
    ''' </summary>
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
    Private stritem_weight_unit_of_measure As String
    Private stritem_volume_unit_of_measure As String
    Private strlithium_battery_energy_content_unit_of_measure As String
    Private strlithium_battery_weight_unit_of_measure As String
    Private strbattery_weight_unit_of_measure As String


    'Add 2015/11/13
    Private _Quantity As Integer        '個数
    ''' <summary>
    ''' Written to the LowPrice and HighPrice columns; a null column loads as 0.
    ''' </summary>
    Private _LowPrice, _HighPrice As Integer    '最低、最高価格
    ''' <summary>
    ''' Newline-separated "Key:Value" lines, maintained by addYobi and delYobi and read by getYobi;
    ''' keys are compared after trimming and are case-sensitive.
    ''' </summary>
    Private _Yobi As String
    ''' <summary>
    ''' isFBA looks for "FBA" inside this text, so it must be non-Nothing before isFBA is read.
    ''' </summary>
    Private _Media As String

    ''' <summary>
    ''' Public fields like these are not persisted by the SQL in this class; clone copies only
    ''' isNoTitle among them.
    ''' </summary>
    Public ShipGroup As String
    Public isNoTitle As Boolean
    ''' <summary>
    ''' Held in memory only; neither read from the row nor written by the INSERTs.
    ''' </summary>
    Public OriginalCurrentPrice As Integer    'Add 2021/06/08 定価

    Public isFindMyPrice As Boolean               'Add 2021/12/10 自アカウントの最安値取得済みかどうか
    Public MyShippingPrice As Integer             '自アカウントの取得済みの送料
    Public isMyAmazonDataGet As Boolean
    Public myAmazonPrice As Integer
    Public myAmazonShippingPrice As Integer


    Public ShippingPriceShow As Integer 'Add 2022/06/01 一覧に表示する送料

    ''' <summary>
    ''' Builds a new Goods from this one for listing data, prices, Quantity, Yobi and Media. GoodsID
    ''' is not copied, so the copy has ID 0 until saved. Purchase date, mail date, sale price and
    ''' customer are copied only when isSold is True, so an unsold copy keeps default dates and
    ''' zeros. Because strings are immutable and addYobi and delYobi replace _Yobi rather than edit
    ''' it, changing Yobi on the copy does not affect this object.
    ''' </summary>
    Public Function clone(ByVal isSold As Boolean) As Goods
        Dim goods1 As New Goods
        goods1.Title = Title
        goods1.SKU = SKU
        goods1.ExhibitDate = ExhibitDate
        goods1.PurchasePrice = PurchasePrice
        goods1.CurrentPrice = CurrentPrice
        goods1.ExhibitPrice = ExhibitPrice
        goods1.ExhibitRanking = ExhibitRanking
        goods1.CurrentRanking = CurrentRanking
        goods1.Condition = Condition
        goods1.Comment = Comment
        goods1.ProductId = ProductId
        goods1.OverSeaShip = OverSeaShip
        goods1.ProductIdType = ProductIdType
        goods1.ExhibitId = ExhibitId
        goods1.NotPriceChange = NotPriceChange
        goods1.PriceUpDate = PriceUpDate
        goods1.Quantity = Quantity
        goods1.LowPrice = LowPrice
        goods1.HighPrice = HighPrice
        goods1.Yobi = Yobi
        goods1.Media = Media
        goods1.isNoTitle = isNoTitle
        ' For a False isSold the four sale fields stay at their type defaults, which addDB would
        ' then write as such.
        If isSold = True Then
            goods1.PurchaseDay = PurchaseDay
            goods1.OrderMailSendDay = OrderMailSendDay
            goods1.SalesPrice = SalesPrice
            goods1.CustomerID = CustomerID
        End If
        Return goods1
    End Function


    ''' <summary>
    ''' Builds one INSERT from the current fields and runs it through WriteDB; GoodsId is not in the
    ''' column list. Text values have every single quote doubled so they stay inside their SQL
    ''' literal. Dates are written in three ways: ExhibitDate with a fixed yyyy/MM/dd format,
    ''' PriceUpDate with the default Date-to-string conversion, and the purchase and mail dates with
    ''' ToShortDateString. The last two depend on the current culture.
    ''' </summary>
    Public Function addDB() As Integer
        Dim SQL As String
        Dim skuSql As String
        ' Start 1 and count -1 replace every occurrence; SKU "A'B" becomes "A''B". The Text
        ' compare mode makes no difference for a quote character.
        skuSql = Replace(SKU, "'", "''", 1, -1, CompareMethod.Text)
        Dim commentSql As String
        commentSql = Replace(Me.strCommment, "'", "''", 1, -1, CompareMethod.Text)
        Dim titleSql As String
        titleSql = Replace(Me.strTitle, "'", "''", 1, -1, CompareMethod.Text)

        SQL = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
        SQL = SQL & "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
        SQL = SQL & "[Product-id-type],[NotPriceChange],[PriceUpDate],[Quantity],[LowPrice],[HighPrice],[Media],[Yobi],"
        SQL = SQL & "[CustomerId],[PurchaseDay],[OrderMailSendDay],[ExhibitId],[SalesPrice])"
        ' The column order above and the value order here must stay matched one to one; adding a
        ' column means adding its value at the same position.
        SQL = SQL & " Values ('" & titleSql & "','" & skuSql & "','" & Format(Me.ExhibitDate, "yyyy/MM/dd") & "',"
        SQL = SQL & PurchasePrice & "," & CurrentPrice & "," & ExhibitPrice & ","
        SQL = SQL & Me.ExhibitRanking & "," & Me.CurrentRanking & "," & Me.Condition & ",'"
        SQL = SQL & commentSql & "','" & Replace(Me.ProductId, "'", "''") & "'," & Me.OverSeaShip & ","
        ' Only this value and the two after it use a culture-dependent date string.
        SQL = SQL & Me.ProductIdType & "," & NotPriceChange & ",'" & PriceUpDate & "',"
        SQL = SQL & Quantity & "," & LowPrice & "," & HighPrice & ",'" & Replace(Media, "'", "''") & "','" & Replace(Yobi, "'", "''") & "',"
        SQL = SQL & Me.CustomerID & ",'" & PurchaseDay.ToShortDateString & "','" & OrderMailSendDay.ToShortDateString & "','"
        SQL = SQL & Replace(ExhibitId, "'", "''") & "'," & Me.SalesPrice & ")"
        WriteDB(SQL)
    End Function

    ''' <summary>
    ''' Produces the same INSERT as addDB, character for character, so a column change must be made
    ''' here, in addDB and in addDBbySell alike.
    ''' </summary>
    Public Function DS2addDB() As Integer
        Dim SQL As String
        Dim skuSql As String
        skuSql = Replace(SKU, "'", "''", 1, -1, CompareMethod.Text)
        Dim commentSql As String
        commentSql = Replace(Me.strCommment, "'", "''", 1, -1, CompareMethod.Text)
        Dim titleSql As String
        titleSql = Replace(Me.strTitle, "'", "''", 1, -1, CompareMethod.Text)

        SQL = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
        SQL = SQL & "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
        SQL = SQL & "[Product-id-type],[NotPriceChange],[PriceUpDate],[Quantity],[LowPrice],[HighPrice],[Media],[Yobi],"
        SQL = SQL & "[CustomerId],[PurchaseDay],[OrderMailSendDay],[ExhibitId],[SalesPrice])"
        SQL = SQL & " Values ('" & titleSql & "','" & skuSql & "','" & Format(Me.ExhibitDate, "yyyy/MM/dd") & "',"
        SQL = SQL & PurchasePrice & "," & CurrentPrice & "," & ExhibitPrice & ","
        SQL = SQL & Me.ExhibitRanking & "," & Me.CurrentRanking & "," & Me.Condition & ",'"
        SQL = SQL & commentSql & "','" & Replace(Me.ProductId, "'", "''") & "'," & Me.OverSeaShip & ","
        SQL = SQL & Me.ProductIdType & "," & NotPriceChange & ",'" & PriceUpDate & "',"
        SQL = SQL & Quantity & "," & LowPrice & "," & HighPrice & ",'" & Replace(Media, "'", "''") & "','" & Replace(Yobi, "'", "''") & "',"
        SQL = SQL & Me.CustomerID & ",'" & PurchaseDay.ToShortDateString & "','" & OrderMailSendDay.ToShortDateString & "','"
        SQL = SQL & Replace(ExhibitId, "'", "''") & "'," & Me.SalesPrice & ")"
        WriteDB(SQL)
    End Function

    ''' <summary>
    ''' Records the sale of OG.Count units. Example: Quantity 5 and OG.Count 2 leaves the stock row
    ''' at 3. Quantity 2 and OG.Count 2 gives 0, which is not above 0, so the row is deleted through
    ''' DataBase.dbGoods.Delete. In both cases a copy of this record is then inserted with Quantity
    ''' 0 as the sold entry. The method returns the GoodsId found for that entry, or 0 when none is
    ''' found, since Return Nothing in an Integer function yields 0.
    ''' </summary>
    Public Function addDBbySell(ByVal OG As OrderReportGoods) As Integer
        Dim SQL As String
        Dim skuSql As String
        skuSql = Replace(SKU, "'", "''", 1, -1, CompareMethod.Text)
        Dim commentSql As String
        commentSql = Replace(Me.strCommment, "'", "''", 1, -1, CompareMethod.Text)
        Dim titleSql As String
        titleSql = Replace(Me.strTitle, "'", "''", 1, -1, CompareMethod.Text)


        '数量を更新
        If Me.Quantity - OG.Count > 0 Then
            ' The new quantity is computed from the in-memory Quantity, not re-read from the
            ' database, so this object must be current when the method is called.
            SQL = "Update goods Set Quantity = " & Me.Quantity - OG.Count
            SQL = SQL & " Where GoodsId = " & Me.GoodsID
            WriteDB(SQL)
        Else
            DataBase.dbGoods.Delete(Me)
        End If


        '商品を登録
        SQL = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
        SQL = SQL & "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
        SQL = SQL & "[Product-id-type],[NotPriceChange],[PriceUpDate],[Quantity],[LowPrice],[HighPrice],[Media],[Yobi],"
        SQL = SQL & "[CustomerId],[PurchaseDay],[OrderMailSendDay],[ExhibitId],[SalesPrice])"
        SQL = SQL & " Values ('" & titleSql & "','" & skuSql & "','" & Format(Me.ExhibitDate, "yyyy/MM/dd") & "',"
        SQL = SQL & PurchasePrice & "," & CurrentPrice & "," & ExhibitPrice & ","
        SQL = SQL & Me.ExhibitRanking & "," & Me.CurrentRanking & "," & Me.Condition & ",'"
        SQL = SQL & commentSql & "','" & Replace(Me.ProductId, "'", "''") & "'," & Me.OverSeaShip & ","
        SQL = SQL & Me.ProductIdType & "," & NotPriceChange & ",'" & PriceUpDate & "',"
        ' The literal 0 for Quantity is what marks this row as the sold entry; the SELECT below
        ' finds it by that value.
        SQL = SQL & 0 & "," & LowPrice & "," & HighPrice & ",'" & Replace(Media, "'", "''") & "','" & Replace(Yobi, "'", "''") & "',"
        SQL = SQL & Me.CustomerID & ",'" & PurchaseDay.ToShortDateString & "','" & OrderMailSendDay.ToShortDateString & "','"
        SQL = SQL & Replace(ExhibitId, "'", "''") & "'," & Me.SalesPrice & ")"
        WriteDB(SQL)

        ' Any row of this SKU with Quantity 0 matches, including earlier sold copies. Matches are
        ' ordered by GoodsId, highest first, so the row just inserted comes first.
        SQL = "SELECT goods.GoodsId, goods.SKU FROM goods WHERE (goods.SKU='" & skuSql & "' and goods.Quantity = " & 0 & ") ORDER BY goods.GoodsId DESC"
        ' ReadDB returns a DataSet whose first table holds the matching GoodsId and SKU rows.
        Dim ds As DataSet = ReadDB(SQL, "goods")
        If Not ds Is Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Skips a row whose id equals this object's own GoodsID, so the method never hands
                ' back the record it was called on.
                If dr.Item(0) <> Me.GoodsID Then
                    Return dr.Item(0)
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every field from a goods DataRow; each column named here must exist in the row, or
    ''' Item throws. Each null column is replaced by a literal that is converted implicitly to the
    ''' field type: "000000" and "0" become 0, "0001/1/1" becomes the minimum date, and "0" for
    ''' NotPriceChange becomes False. Field initializers such as bolQuantityChange = True still run
    ''' before this body.
    ''' </summary>
    Public Sub New(ByVal DsPurchaseGoods As DataRow)
        With DsPurchaseGoods
            intGoodsID = IIf(Not .Item("GoodsId") Is DBNull.Value, .Item("GoodsId"), "000000")
            strTitle = IIf(Not .Item("Title") Is DBNull.Value, .Item("Title"), "")
            strSKU = IIf(Not .Item("SKU") Is DBNull.Value, .Item("SKU"), "000000")
            datExhibitDate = IIf(Not .Item("ExhibitDate") Is DBNull.Value, .Item("ExhibitDate"), "0001/1/1")
            intPurchasePrice = IIf(Not .Item("PurchasePrice") Is DBNull.Value, .Item("PurchasePrice"), "0")
            intCurrentPrice = IIf(Not .Item("CurrentPrice") Is DBNull.Value, .Item("CurrentPrice"), "0")
            intExhibitPrice = IIf(Not .Item("ExhibitPrice") Is DBNull.Value, .Item("ExhibitPrice"), "0")
            intExhibitRanking = IIf(Not .Item("ExhibitRanking") Is DBNull.Value, .Item("ExhibitRanking"), "0")
            intCurrentRanking = IIf(Not .Item("CurrentRanking") Is DBNull.Value, .Item("CurrentRanking"), "0")
            intCondition = IIf(Not .Item("Item-condition") Is DBNull.Value, .Item("Item-condition"), "0")
            ' A null Item-note or Product-id loads as the text "0", not as an empty string, and
            ' that text is what the INSERTs write back.
            strCommment = IIf(Not .Item("Item-note") Is DBNull.Value, .Item("Item-note"), "0")
            strProductid = IIf(Not .Item("Product-id") Is DBNull.Value, .Item("Product-id"), "0")
            intOverSeaShip = IIf(Not .Item("Will-Ship-Internationally") Is DBNull.Value, .Item("Will-Ship-Internationally"), "0")
            intCustomerID = IIf(Not .Item("CustomerId") Is DBNull.Value, .Item("CustomerId"), "0")
            intProductIdType = IIf(Not .Item("Product-id-type") Is DBNull.Value, .Item("Product-id-type"), "0")
            datPurchaseDay = IIf(Not .Item("PurchaseDay") Is DBNull.Value, .Item("PurchaseDay"), "0001/1/1")
            datOrderMailSendDay = IIf(Not .Item("OrderMailSendDay") Is DBNull.Value, .Item("OrderMailSendDay"), "0001/1/1")
            strExhibitId = IIf(Not .Item("ExhibitId") Is DBNull.Value, .Item("ExhibitId"), "")
            intSalesPrice = IIf(Not .Item("SalesPrice") Is DBNull.Value, .Item("SalesPrice"), "0")

            bolNotPriceChange = IIf(Not .Item("NotPriceChange") Is DBNull.Value, .Item("NotPriceChange"), "0")
            datPriceUpDate = IIf(Not .Item("PriceUpDate") Is DBNull.Value, .Item("PriceUpDate"), "0001/1/1")

            ' A null Quantity loads as 1, unlike the other numeric columns, which default to 0.
            _Quantity = IIf(Not .Item("Quantity") Is DBNull.Value, .Item("Quantity"), 1)
            _LowPrice = IIf(Not .Item("LowPrice") Is DBNull.Value, .Item("LowPrice"), 0)
            _HighPrice = IIf(Not .Item("HighPrice") Is DBNull.Value, .Item("HighPrice"), 0)
            _Yobi = IIf(Not .Item("Yobi") Is DBNull.Value, .Item("Yobi"), "")
            _Media = IIf(Not .Item("Media") Is DBNull.Value, .Item("Media"), "")

            ' Must come after _Yobi and _Media are assigned above, because getYobi reads _Yobi.
            ' Example: Yobi "FNSKU:X123" with a blank Media gives Media "FBA"; a Media that is
            ' already set is kept.
            If getYobi("FNSKU") <> "" And _Media = "" Then
                _Media = "FBA"
            End If

        End With
    End Sub

    ''' <summary>
    ''' Leaves every field at its default, so strings such as _Media and _Yobi stay Nothing until
    ''' they are set.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Title and SKU joined by one space; for "Book" and "S1" the result is "Book S1".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return strTitle & " " & strSKU
    End Function

    Public Property GoodsID() As Integer
        Get
            Return intGoodsID
        End Get
        Set(ByVal Value As Integer)
            intGoodsID = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return strTitle
        End Get
        Set(ByVal Value As String)
            strTitle = Value
        End Set
    End Property

    Public Property SKU() As String
        Get
            Return strSKU
        End Get
        Set(ByVal Value As String)
            strSKU = Value
        End Set
    End Property

    Public Property ExhibitDate() As Date
        Get
            Return datExhibitDate
        End Get
        Set(ByVal Value As Date)
            datExhibitDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is Decimal but the backing field is Integer, so a value set here is rounded on
    ''' assignment: 100.5 becomes 100 and 101.5 becomes 102, rounding halves to even.
    ''' </summary>
    Public Property PurchasePrice() As Decimal
        Get
            Return intPurchasePrice
        End Get
        Set(ByVal Value As Decimal)
            intPurchasePrice = Value
        End Set
    End Property

    Public Property CurrentPrice() As Decimal
        Get
            Return intCurrentPrice
        End Get
        Set(ByVal Value As Decimal)
            intCurrentPrice = Value
        End Set
    End Property

    Public Property ExhibitPrice() As Integer
        Get
            Return intExhibitPrice
        End Get
        Set(ByVal Value As Integer)
            intExhibitPrice = Value
        End Set
    End Property

    Public Property ExhibitRanking() As Integer
        Get
            Return intExhibitRanking
        End Get
        Set(ByVal Value As Integer)
            intExhibitRanking = Value
        End Set
    End Property

    Public Property CurrentRanking() As Integer
        Get
            Return intCurrentRanking
        End Get
        Set(ByVal Value As Integer)
            intCurrentRanking = Value
        End Set
    End Property

    Public Property Condition() As Integer
        Get
            Return intCondition
        End Get
        Set(ByVal Value As Integer)
            intCondition = Value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return strCommment
        End Get
        Set(ByVal Value As String)
            strCommment = Value
        End Set
    End Property

    Public Property ProductId() As String
        Get
            Return strProductid
        End Get
        Set(ByVal Value As String)
            strProductid = Value
        End Set
    End Property

    Public Property OverSeaShip() As Integer
        Get
            Return intOverSeaShip
        End Get
        Set(ByVal Value As Integer)
            intOverSeaShip = Value
        End Set
    End Property

    Public Property CustomerID() As Integer
        Get
            Return intCustomerID
        End Get
        Set(ByVal Value As Integer)
            intCustomerID = Value
        End Set
    End Property

    Public Property ProductIdType() As Integer
        Get
            Return intProductIdType
        End Get
        Set(ByVal Value As Integer)
            intProductIdType = Value
        End Set
    End Property

    Public Property PurchaseDay() As Date
        Get
            Return datPurchaseDay
        End Get
        Set(ByVal Value As Date)
            datPurchaseDay = Value
        End Set
    End Property

    Public Property OrderMailSendDay() As Date
        Get
            Return datOrderMailSendDay
        End Get
        Set(ByVal Value As Date)
            datOrderMailSendDay = Value
        End Set
    End Property

    Public Property ExhibitId() As String
        Get
            Return strExhibitId
        End Get
        Set(ByVal Value As String)
            strExhibitId = Value
        End Set
    End Property

    Public Property SalesPrice() As Integer
        Get
            Return intSalesPrice
        End Get
        Set(ByVal Value As Integer)
            intSalesPrice = Value
        End Set
    End Property

    Public Property NotPriceChange() As Boolean
        Get
            Return bolNotPriceChange
        End Get
        Set(ByVal Value As Boolean)
            bolNotPriceChange = Value
        End Set
    End Property

    Public Property PriceUpDate() As Date
        Get
            Return datPriceUpDate
        End Get
        Set(ByVal Value As Date)
            datPriceUpDate = Value
        End Set
    End Property

    Public Property Quantity As Integer
        Get
            Return _Quantity
        End Get
        Set(value As Integer)
            _Quantity = value
        End Set
    End Property

    Public Property LowPrice As Integer
        Get
            Return _LowPrice
        End Get
        Set(value As Integer)
            _LowPrice = value
        End Set
    End Property

    Public Property HighPrice As Integer
        Get
            Return _HighPrice
        End Get
        Set(value As Integer)
            _HighPrice = value
        End Set
    End Property

    Public Property Yobi As String
        Get
            Return _Yobi
        End Get
        Set(value As String)
            _Yobi = value
        End Set
    End Property

    ''' <summary>
    ''' Sets Key to Value in the Yobi text. It updates the first line with a matching key, or
    ''' appends a new line when no line matches.
    ''' </summary>
    Public Sub addYobi(Key As String, Value As String)
        ' In this first-entry case Key and Value are stored without trimming, while the other
        ' branches trim them.
        If _Yobi Is Nothing OrElse _Yobi.Trim = "" Then
            _Yobi = Key & ":" & Value
        Else
            ' Each piece is trimmed before its key is compared, so stray line-break or space
            ' characters around a line do not prevent a match.
            Dim yobis() As String = _Yobi.Split(vbNewLine)
            Dim isGet As Boolean
            For i = 0 To yobis.Length - 1
                ' A line without a colon yields the whole line as its key. Exit For means that
                ' when the key appears twice, only the first copy is updated.
                If yobis(i).Split(":")(0).Trim = Key.Trim Then
                    isGet = True
                    yobis(i) = Key.Trim & ":" & Value.Trim
                    Exit For
                End If
            Next

            If isGet = True Then
                '配列をバラバラにする
                Dim hozen As New Text.StringBuilder
                For Each x As String In yobis
                    If x.Trim.Length > 0 Then
                        hozen.Append(x.Trim & vbNewLine)
                    End If
                Next
                _Yobi = hozen.ToString
            Else
                ' Appending keeps the existing lines as they are. Example: "A:1" with
                ' addYobi("C","4") becomes "A:1" and "C:4" with no trailing newline.
                _Yobi = _Yobi.Trim & vbNewLine & Key.Trim & ":" & Value.Trim

            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes every line whose trimmed key equals Key, not just the first, and rebuilds the text
    ''' from the remaining non-blank lines. When nothing is left the result is an empty string; an
    ''' empty or Nothing Yobi is left unchanged.
    ''' </summary>
    Public Sub delYobi(Key As String)
        If Not _Yobi Is Nothing AndAlso _Yobi.Trim <> "" Then
            Dim yobis() As String = _Yobi.Split(vbNewLine)
            Dim hozen As New Text.StringBuilder
            For i = 0 To yobis.Length - 1
                If yobis(i).Trim.Length > 0 Then        'Add 2021/09/06
                    ' Matching lines fall into the empty branch and are left out of the rebuilt
                    ' text; all other lines are kept.
                    If yobis(i).Split(":")(0).Trim = Key.Trim Then
                    Else
                        'Upd 2021/09/06
                        If yobis(i).Trim.Length > 0 Then
                            hozen.Append(yobis(i).Trim & vbNewLine)
                        End If
                    End If
                End If
            Next
            ' The rebuilt text ends with a newline whenever at least one line survives.
            _Yobi = hozen.ToString
        End If
    End Sub

    ''' <summary>
    ''' Returns the value of the first line whose key equals the trimmed key, or "" when no line
    ''' matches. With key "ALL" it returns every line, trimmed and joined by newlines.
    ''' </summary>
    Public Function getYobi(key As String) As String
        Dim result As String = ""
        Dim isGet As Boolean
        ' VB string equality treats Nothing as "", so a Yobi that was never set also takes this
        ' branch.
        If _Yobi = "" Then
            result = ""
        Else
            For Each y As String In _Yobi.Trim.Split(vbNewLine)
                If y.Split(":")(0).Trim = key.Trim Then
                    isGet = True
                    ' The value is all the text after the first colon, so "K:a:b" gives "a:b". A
                    ' matching line with no colon makes the (1) index throw.
                    result = y.Split(New Char() {":"c}, 2)(1).Trim
                    Exit For

                ElseIf key.Trim = "ALL" Then
                    ' "ALL" is checked only after the key comparison, so a line whose own key is
                    ' "ALL" is returned as a single value instead of the full listing.
                    isGet = True
                    If result = "" Then
                        result = result & y.Trim
                    Else
                        result = result & vbNewLine & y.Trim
                    End If
                End If
            Next
            ' Neither branch assigned anything when no line matched, so result is already "" here.
            If Not isGet Then
                result = ""
            End If
        End If

        Return result
    End Function

    Public Property Media As String
        Get
            Return _Media
        End Get
        Set(value As String)
            _Media = value
        End Set
    End Property

    ''' <summary>
    ''' Uses a substring test, so "FBA" anywhere in Media counts, and the test is case-sensitive. It
    ''' requires Media to be set: on a Goods made with New() and no Media assigned, Contains is
    ''' called on Nothing.
    ''' </summary>
    Public ReadOnly Property isFBA As Boolean
        Get
            If _Media.Contains("FBA") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


    Public ReadOnly Property SalesCount As Integer
        Get
            Dim qy As Integer
            Dim result As Integer
            ' The Yobi "SalesCount" value counts only when IsNumeric accepts it; otherwise the
            ' property is 0.
            If IsNumeric(getYobi("SalesCount")) Then
                result = CInt(getYobi("SalesCount"))
            End If

            Return qy + result
        End Get
    End Property


    ''' <summary>
    ''' Combines the current Quantity with the SalesCount stored in Yobi. Examples: Quantity 3 and
    ''' SalesCount 2 give 5; Quantity 3 and no count give 3; Quantity 0 and SalesCount 2 give 2;
    ''' Quantity 0 and no count give 1.
    ''' </summary>
    Public ReadOnly Property SyuppinCount As Integer
        Get
            Dim result As Integer
            ' A zero or negative Quantity takes the branches below, which use only the stored
            ' count.
            If Quantity > 0 Then
                If IsNumeric(getYobi("SalesCount")) Then
                    result = Quantity + CInt(getYobi("SalesCount"))
                Else
                    result = Me.Quantity
                End If
            ElseIf IsNumeric(getYobi("SalesCount")) Then
                ' CInt rounds a fractional value that IsNumeric accepts, so "2.5" becomes 2.
                result = CInt(getYobi("SalesCount"))
            Else
                ' With no stock and no numeric count, the result falls back to 1 and never to 0.
                result = 1
            End If

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Read from Yobi on every access; a missing entry gives "", not Nothing.
    ''' </summary>
    Public ReadOnly Property Category As String
        Get
            Return getYobi("Category")
        End Get
    End Property

    ''' <summary>
    ''' Chooses a value by exact, case-sensitive Category match: "Music", "DVD", "Book" or "Video".
    ''' A blank category is treated like "Book", and any other text, "music" included, takes the
    ''' Other value.
    ''' </summary>
    Public ReadOnly Property Seiyakuryo() As Integer
        Get
            Dim ret As Integer
            If Category = "Music" Then
                ret = SeiyakuryoMusic
            ElseIf Category = "DVD" Then
                ret = SeiyakuryoDVD
            ElseIf Category.Trim = "" Then
                ' The blank-category test comes before the "Book" test, but both lead to the same
                ' value.
                ret = SeiyakuryoBook
            ElseIf Category = "Book" Then
                ret = SeiyakuryoBook
            ElseIf Category = "Video" Then
                ret = SeiyakuryoVHS
            Else
                ret = SeiyakuryoOther
            End If
            Return ret
        End Get
    End Property


    '配送料を返す
    Public ReadOnly Property Haisouryou() As Integer
        Get
            ' Same matching as Seiyakuryo, but here "Video" selects SouryouVideo. The Other value
            ' is read through Parameters, while the rest are used unqualified.
            Dim ret As Integer
            If Category = "Music" Then
                ret = SouryouMusic
            ElseIf Category = "DVD" Then
                ret = SouryouDVD
            ElseIf Category = "Video" Then
                ret = SouryouVideo
            ElseIf Category.Trim = "" Then
                ret = SouryouBook
            ElseIf Category = "Book" Then
                ret = SouryouBook
            Else
                ret = Parameters.SouryouOther
            End If
            Return ret
        End Get
    End Property


    ''' <summary>
    ''' The five ProcRec properties only store and return strings; this class neither loads nor
    ''' saves them.
    ''' </summary>
    Public Property ProcRec1() As String
        Get
            Return strProcRec1
        End Get
        Set(Value As String)
            strProcRec1 = Value
        End Set
    End Property
    Public Property ProcRec2() As String
        Get
            Return strProcRec2
        End Get
        Set(Value As String)
            strProcRec2 = Value
        End Set
    End Property
    Public Property ProcRec3() As String
        Get
            Return strProcRec3
        End Get
        Set(Value As String)
            strProcRec3 = Value
        End Set
    End Property
    Public Property ProcRec4() As String
        Get
            Return strProcRec4
        End Get
        Set(Value As String)
            strProcRec4 = Value
        End Set
    End Property
    Public Property ProcRec5() As String
        Get
            Return strProcRec5
        End Get
        Set(Value As String)
            strProcRec5 = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a field initialised to True, so both constructors start with True until a caller
    ''' changes it.
    ''' </summary>
    Public Property isQuantityChange() As Boolean
        Get
            Return bolQuantityChange
        End Get
        Set(Value As Boolean)
            bolQuantityChange = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts False in both constructors and is never loaded from or saved to the goods row here.
    ''' </summary>
    Public Property isLimitOver() As Boolean
        Get
            Return bolLimitOver
        End Get
        Set(Value As Boolean)
            bolLimitOver = Value
        End Set
    End Property


    'Add 2024/7/17
    Public Property batteries_required() As Boolean
        Get
            ' All battery and hazardous-goods properties from here on store their values as
            ' strings, even counts and weights, with units held in the separate unit_of_measure
            ' properties.
            Return bolbatteries_required
        End Get
        Set(ByVal Value As Boolean)
            bolbatteries_required = Value
        End Set
    End Property
    Public Property are_batteries_included() As Boolean
        Get
            Return bolare_batteries_included
        End Get
        Set(ByVal Value As Boolean)
            bolare_batteries_included = Value
        End Set
    End Property
    Public Property battery_cell_composition() As String
        Get
            Return strbattery_cell_composition
        End Get
        Set(ByVal Value As String)
            strbattery_cell_composition = Value
        End Set
    End Property
    Public Property battery_type() As String
        Get
            Return strbattery_type
        End Get
        Set(ByVal Value As String)
            strbattery_type = Value
        End Set
    End Property
    Public Property number_of_batteries() As String
        Get
            Return strnumber_of_batteries
        End Get
        Set(ByVal Value As String)
            strnumber_of_batteries = Value
        End Set
    End Property
    Public Property battery_weight() As String
        Get
            Return strbattery_weight
        End Get
        Set(ByVal Value As String)
            strbattery_weight = Value
        End Set
    End Property
    Public Property number_of_lithium_ion_cells() As String
        Get
            Return strnumber_of_lithium_ion_cells
        End Get
        Set(ByVal Value As String)
            strnumber_of_lithium_ion_cells = Value
        End Set
    End Property
    Public Property number_of_lithium_metal_cells() As String
        Get
            Return strnumber_of_lithium_metal_cells
        End Get
        Set(ByVal Value As String)
            strnumber_of_lithium_metal_cells = Value
        End Set
    End Property
    Public Property lithium_battery_packaging() As String
        Get
            Return strlithium_battery_packaging
        End Get
        Set(ByVal Value As String)
            strlithium_battery_packaging = Value
        End Set
    End Property
    Public Property lithium_battery_energy_content() As String
        Get
            Return strlithium_battery_energy_content
        End Get
        Set(ByVal Value As String)
            strlithium_battery_energy_content = Value
        End Set
    End Property
    Public Property lithium_battery_weight() As String
        Get
            Return strlithium_battery_weight
        End Get
        Set(ByVal Value As String)
            strlithium_battery_weight = Value
        End Set
    End Property
    Public Property supplier_declared_dg_hz_regulation() As String
        Get
            Return strsupplier_declared_dg_hz_regulation
        End Get
        Set(ByVal Value As String)
            strsupplier_declared_dg_hz_regulation = Value
        End Set
    End Property
    Public Property hazmat_united_nations_regulatory_id() As String
        Get
            Return strhazmat_united_nations_regulatory_id
        End Get
        Set(ByVal Value As String)
            strhazmat_united_nations_regulatory_id = Value
        End Set
    End Property
    Public Property safety_data_sheet_url() As String
        Get
            Return strsafety_data_sheet_url
        End Get
        Set(ByVal Value As String)
            strsafety_data_sheet_url = Value
        End Set
    End Property
    Public Property item_weight() As String
        Get
            Return stritem_weight
        End Get
        Set(ByVal Value As String)
            stritem_weight = Value
        End Set
    End Property
    Public Property item_volume() As String
        Get
            Return stritem_volume
        End Get
        Set(ByVal Value As String)
            stritem_volume = Value
        End Set
    End Property
    Public Property flash_point() As String
        Get
            Return strflash_point
        End Get
        Set(ByVal Value As String)
            strflash_point = Value
        End Set
    End Property
    Public Property ghs_classification_class() As String
        Get
            Return strghs_classification_class
        End Get
        Set(ByVal Value As String)
            strghs_classification_class = Value
        End Set
    End Property
    Public Property item_weight_unit_of_measure() As String
        Get
            Return stritem_weight_unit_of_measure
        End Get
        Set(ByVal Value As String)
            stritem_weight_unit_of_measure = Value
        End Set
    End Property
    Public Property item_volume_unit_of_measure() As String
        Get
            Return stritem_volume_unit_of_measure
        End Get
        Set(ByVal Value As String)
            stritem_volume_unit_of_measure = Value
        End Set
    End Property
    Public Property lithium_battery_energy_content_unit_of_measure() As String
        Get
            Return strlithium_battery_energy_content_unit_of_measure
        End Get
        Set(ByVal Value As String)
            strlithium_battery_energy_content_unit_of_measure = Value
        End Set
    End Property
    Public Property lithium_battery_weight_unit_of_measure() As String
        Get
            Return strlithium_battery_weight_unit_of_measure
        End Get
        Set(ByVal Value As String)
            strlithium_battery_weight_unit_of_measure = Value
        End Set
    End Property
    Public Property battery_weight_unit_of_measure() As String
        Get
            Return strbattery_weight_unit_of_measure
        End Get
        Set(ByVal Value As String)
            strbattery_weight_unit_of_measure = Value
        End Set
    End Property

End Class
End Namespace
