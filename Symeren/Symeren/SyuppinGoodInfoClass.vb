' Holds one product listing row being prepared for Amazon. It is saved as a single tab-separated
' line and turned into a Goods object for listing. The tab-string constructor reads the fields
' that ToString writes, in the same order, and builds GD from them; the empty constructor leaves
' GD unset. setMWSGoodsData looks up catalog products for the input code, preferring non-ebook
' results, then copies the ASIN, title, category and list price of the product at SelectedIndex
' into the row and into GD. Every string property setter trims its value, and the numeric ones
' silently ignore non-numeric input.
Namespace Symeren
    Public Class SyuppinGoodsInfo
        Public GI As GoodsInfo
        ''' <summary>
        ''' Built by the tab-string constructor; both lookup methods write ProductId and Title into
        ''' it, so it must be assigned before they run.
        ''' </summary>
        Public GD As Goods
        Public PC As PriceChange.PriceComment
        ''' <summary>
        ''' Product list from the last lookup; the selection loops set isCheck on its entries.
        ''' </summary>
        Public ListMatchRes As ListMatchingProductsResponse
        Public isGetASIN As Boolean
        Public isGetPrice As Boolean
        ''' <summary>
        ''' Becomes True once a lookup yields at least one product whose group is not an ebook;
        ''' round-trips as field 2.
        ''' </summary>
        Public isDataGet As Boolean
        Public isMulti As Boolean
        ''' <summary>
        ''' Index into ListMatchRes.Products of the chosen product; written as field 35 and parsed
        ''' back as Integer.
        ''' </summary>
        Public SelectedIndex As Integer
        ''' <summary>
        ''' List price of the product finally selected; ToString does not write it, so it is lost on
        ''' a save and reload.
        ''' </summary>
        Public teika As Integer
        ''' <summary>
        ''' Reset to False by the tab-string constructor and not written by ToString.
        ''' </summary>
        Public isSameAsinCond As Boolean
        ''' <summary>
        ''' Fills ListMatchRes for 入力 and selects one product. Codes that GoodsInfo.getIdType
        ''' recognises go to setMWSGoodsDataJanAsin. Anything else goes through the catalog search,
        ''' then, while every result is an ebook, through two id-based retries. An empty result
        ''' counts as ebook-only, because the checking loops never get to clear the flag.
        ''' </summary>
        Sub setMWSGoodsData()
            ' With isJAN12 a leading "0" is prepended, so a 12-digit code is looked up as 13
            ' characters; every id-based call below uses the same prefix.
            If GoodsInfo.getIdType(If(isJAN12, 0 & 入力, 入力)) <> String.Empty Then
                setMWSGoodsDataJanAsin()
                Return
            End If
            ' The catalog search receives the raw input, while the response is tagged with the
            ' prefixed code.
            ListMatchRes = New ListMatchingProductsResponse(UtilAzure.SearchCatalogItems(入力, ""), If(isJAN12, 0 & 入力, 入力))
            Dim i As Integer
            Dim isEbookOnly As Boolean = True
            ' isEbookOnly stays True only when every product's group contains "ebooks" in any
            ' letter case; a null group falls back to an empty string and so counts as non-ebook.
            For i = 0 To ListMatchRes.Products.Count - 1
                If Not If(ListMatchRes.Products(i).ProductGroup, "").ToLower.Contains("ebooks") Then
                    isEbookOnly = False
                    Exit For
                End If
            Next
            If isEbookOnly Then
                ' First fallback: takes the first product found for the code and requests the
                ' response body for its ASIN. ListMatchRes is replaced even if the new list again
                ' holds only ebooks.
                Dim prs As List(Of Product) = GoodsInfo.getProductsForId(If(isJAN12, 0 & 入力, 入力))
                If Not prs Is Nothing AndAlso prs.Count > 0 Then
                    ListMatchRes = New ListMatchingProductsResponse(GoodsInfo.GetMWSResponseBody(6, "0", False, prs(0).ASIN, ""), prs(0).ASIN)
                    For i = 0 To ListMatchRes.Products.Count - 1
                        If Not If(ListMatchRes.Products(i).ProductGroup, "").ToLower.Contains("ebooks") Then
                            isEbookOnly = False
                            isDataGet = True
                            Exit For
                        End If
                    Next
                End If
            Else
                ' A non-ebook product was already in the search result, so no fallback is needed.
                isDataGet = True
            End If


            ' Second fallback, reached only when both earlier lists held only ebooks. Unlike the
            ' first, it swaps in the new product list only when that list contains a non-ebook
            ' entry; otherwise the previous products stay in place.
            If isEbookOnly Then
                Dim prds As List(Of Product) = GoodsInfo.getProductsForId(If(isJAN12, 0 & 入力, 入力))
                ' Waits here unconditionally, whereas setMWSGoodsDataJanAsin skips the wait when
                ' SpApiOAuthFlag is set.
                UtilSymeren.WaitProductMWS(4)
                ' When prds is Nothing the upper bound becomes -1, so the loop body never runs.
                For i = 0 To If(prds Is Nothing, 0, prds.Count) - 1
                    If Not If(prds(i).ProductGroup, "").ToLower.Contains("ebooks") Then
                        isEbookOnly = False
                        isDataGet = True
                        ListMatchRes.Products = prds
                        Exit For
                    End If
                Next
            Else
                isDataGet = True
            End If


            ' Checks the product at SelectedIndex, copies its data and unchecks the others. If
            ' SelectedIndex is outside the list, nothing is copied and GD keeps its earlier
            ' ProductId and Title.
            For i = 0 To ListMatchRes.Products.Count - 1
                Dim x As Product = ListMatchRes.Products(i)
                If i = SelectedIndex Then
                    x.isCheck = True
                    Me.SelectedIndex = SelectedIndex
                    isGetASIN = True
                    isGetPrice = False
                    Me.ASIN = ListMatchRes.Products(SelectedIndex).ASIN
                    タイトル = ListMatchRes.Products(SelectedIndex).Title
                    If Not ListMatchRes.Products(SelectedIndex).ProductGroup Is Nothing Then
                        Aｶﾃｺﾞﾘ = ListMatchRes.Products(SelectedIndex).ProductGroup
                        ' A group of exactly "ebooks" (any case) with another product after it
                        ' advances SelectedIndex. Example: products [ebook, paperback] with
                        ' SelectedIndex 0. Pass 0 copies the ebook's ASIN and title, moves the
                        ' index to 1 and reads teika from the paperback. Pass 1 then matches the
                        ' new index and overwrites ASIN, title, category and teika with the
                        ' paperback's values.
                        If Aｶﾃｺﾞﾘ.ToLower = "ebooks" And ListMatchRes.Products.Count > SelectedIndex + 1 Then
                            SelectedIndex += 1
                        End If
                    Else
                        ' Assigning Nothing would fail in the trimming setter, so a missing group
                        ' is stored as an empty string.
                        Aｶﾃｺﾞﾘ = ""
                    End If
                    ' ListPrice is read after the possible index advance, so it can come from the
                    ' following product.
                    teika = ListMatchRes.Products(SelectedIndex).ListPrice
                    ' GD receives the ASIN and title as already trimmed by their setters.
                    GD.ProductId = ASIN
                    GD.Title = タイトル
                Else
                    x.isCheck = False
                End If
            Next
        End Sub
        ''' <summary>
        ''' Handles inputs that getIdType classifies. It starts from an empty-body response and
        ''' fills Products from the id-based lookup only if that lookup returns at least one
        ''' non-ebook product. The selection loop that follows matches the one in setMWSGoodsData,
        ''' including the ebook index advance.
        ''' </summary>
        Sub setMWSGoodsDataJanAsin()
            ' A minimal "<a/>" body with no id; the selection loop works on its Products when no
            ' non-ebook product turns up.
            ListMatchRes = New ListMatchingProductsResponse("<a/>", "")

            Dim i As Integer

            Dim prds As List(Of Product) = GoodsInfo.getProductsForId(If(isJAN12, 0 & 入力, 入力))
            ' The throttle wait is skipped when SpApiOAuthFlag is set.
            If Not UtilSymeren.SpApiOAuthFlag Then UtilSymeren.WaitProductMWS(4)
            For i = 0 To If(prds Is Nothing, 0, prds.Count) - 1
                If Not If(prds(i).ProductGroup, "").ToLower.Contains("ebooks") Then
                    isDataGet = True
                    ListMatchRes.Products = prds
                    Exit For
                End If
            Next
            For i = 0 To ListMatchRes.Products.Count - 1
                Dim x As Product = ListMatchRes.Products(i)
                If i = SelectedIndex Then
                    x.isCheck = True
                    Me.SelectedIndex = SelectedIndex
                    isGetASIN = True
                    isGetPrice = False
                    Me.ASIN = ListMatchRes.Products(SelectedIndex).ASIN
                    タイトル = ListMatchRes.Products(SelectedIndex).Title
                    If Not ListMatchRes.Products(SelectedIndex).ProductGroup Is Nothing Then
                        Aｶﾃｺﾞﾘ = ListMatchRes.Products(SelectedIndex).ProductGroup
                        If Aｶﾃｺﾞﾘ.ToLower = "ebooks" And ListMatchRes.Products.Count > SelectedIndex + 1 Then
                            SelectedIndex += 1
                        End If
                    Else
                        Aｶﾃｺﾞﾘ = ""
                    End If
                    teika = ListMatchRes.Products(SelectedIndex).ListPrice
                    GD.ProductId = ASIN
                    GD.Title = タイトル
                Else
                    x.isCheck = False
                End If
            Next
        End Sub
        ''' <summary>
        ''' Writes 40 tab-separated fields (indices 0 to 39) in the exact order the tab-string
        ''' constructor reads them. Booleans appear as "True" or "False", the text the constructor
        ''' compares against. Reordering or inserting a field here needs the same change there. GI,
        ''' GD, PC, ListMatchRes, teika, isJAN12, isNotCompare and isSameAsinCond are not included.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return isGetASIN & vbTab & isGetPrice & vbTab & isDataGet & vbTab & _input & vbTab & _sku & vbTab & category & vbTab & conditionSymeren & vbTab & conditionAmazon & vbTab & comment & vbTab & kakaku & vbTab & saitekika & vbTab & siire & vbTab & suuryou & vbTab & kagen & vbTab & jogen & vbTab & souryou & vbTab & kaigai & vbTab & _asin & vbTab & title & vbTab & AmazonCategory & vbTab & ranking & vbTab & NewCart & vbTab & UsedCart & vbTab &
                Cond1 & vbTab & Price1 & vbTab & Cond2 & vbTab & Price2 & vbTab & Cond3 & vbTab & Price3 & vbTab & Cond4 & vbTab & Price4 & vbTab & Cond5 & vbTab & Price5 & vbTab & JissaiSouryou & vbTab & isMulti & vbTab & SelectedIndex & vbTab & SouSyuppinsu & vbTab & isNotCvs & vbTab & isNotCod & vbTab & ShipGroup
        End Function
        ''' <summary>
        ''' Rebuilds a row from ToString output and derives GD from it. Fields go straight into the
        ''' backing variables, bypassing the setters' trimming and numeric checks.
        ''' </summary>
        Public Sub New(isFBA As Boolean, Value As String)
            ' Nothing or fewer than 37 fields is rejected. Records of 37 to 39 fields still load,
            ' and the missing isNotCvs, isNotCod or ShipGroup keep their defaults.
            If Value Is Nothing OrElse Value.Split(vbTab).Length < 37 Then
                Throw New ApplicationException("入力文字列が不正です by SyuppinGoodsInfo")
            End If
            Dim datas() = Value.Split(vbTab)

            ' Only the text "True" after trimming yields True; any other text yields False. The
            ' same rule applies to fields 1, 2 and 34.
            isGetASIN = IIf(datas(0).Trim = "True", True, False)
            isGetPrice = IIf(datas(1).Trim = "True", True, False)
            isDataGet = IIf(datas(2).Trim = "True", True, False)
            _input = datas(3)
            _sku = datas(4)
            category = datas(5)
            conditionSymeren = datas(6)
            conditionAmazon = datas(7)
            comment = datas(8)
            kakaku = datas(9)
            saitekika = datas(10)
            siire = datas(11)
            suuryou = datas(12)
            kagen = datas(13)
            jogen = datas(14)
            souryou = datas(15)
            kaigai = datas(16)
            _asin = datas(17)
            title = datas(18)
            AmazonCategory = datas(19)
            ranking = datas(20)
            NewCart = datas(21)
            UsedCart = datas(22)
            Cond1 = datas(23)
            Price1 = datas(24)
            Cond2 = datas(25)
            Price2 = datas(26)
            Cond3 = datas(27)
            Price3 = datas(28)
            Cond4 = datas(29)
            Price4 = datas(30)
            Cond5 = datas(31)
            Price5 = datas(32)
            JissaiSouryou = datas(33)
            isMulti = IIf(datas(34).Trim = "True", True, False)
            ' Implicit string-to-Integer conversion: a non-numeric field 35 throws here instead of
            ' defaulting.
            SelectedIndex = datas(35)
            SouSyuppinsu = datas(36)
            ' Optional trailing fields, converted from "True"/"False" text to Boolean.
            If datas.Length > 37 Then isNotCvs = datas(37)
            If datas.Length > 38 Then isNotCod = datas(38)
            If datas.Length > 39 Then ShipGroup = datas(39)
            isSameAsinCond = False

            'Goodsオブジェクト生成
            GD = New Goods
            GD.Comment = コメント
            ' The Category entry is added only for a non-empty Amazon category read from field 19.
            If Not Aｶﾃｺﾞﾘ Is Nothing AndAlso Aｶﾃｺﾞﾘ.Length > 0 Then
                GD.addYobi("Category", Aｶﾃｺﾞﾘ)
            End If
            ' Keeps only the text before the first "(", so "New(unopened)" becomes "New"; without
            ' a parenthesis the whole value is kept.
            GD.Condition = Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ.Split("(")(0)
            ' Both statements after Then belong to the single-line If, so neither price is set
            ' when 価格 is not numeric; the ranking line below works the same way.
            If IsNumeric(価格) Then GD.CurrentPrice = 価格 : GD.ExhibitPrice = 価格
            ' Price changes are disabled only when field 10 is exactly しない.
            GD.NotPriceChange = IIf(最適化 = "しない", True, False)
            If IsNumeric(仕入) Then GD.PurchasePrice = 仕入
            ' A blank or non-numeric quantity defaults to 1.
            If IsNumeric(数量) Then GD.Quantity = 数量 Else GD.Quantity = 1
            If IsNumeric(下限) Then GD.LowPrice = 下限
            If IsNumeric(上限) Then GD.HighPrice = 上限
            ' A shipping price is recorded only for non-FBA rows that have a numeric value.
            If isFBA = False AndAlso IsNumeric(設定送料) Then
                GD.addYobi("ShippingPrice", 設定送料)
            End If
            GD.OverSeaShip = 海外
            If IsNumeric(ﾗﾝｷﾝｸﾞ) Then GD.CurrentRanking = ﾗﾝｷﾝｸﾞ : GD.ExhibitRanking = ﾗﾝｷﾝｸﾞ
            GD.ProductId = ASIN
            If isFBA Then GD.Media = "FBA"
            GD.ProductIdType = 1
            GD.SKU = _sku
            GD.Title = title
            ' VB treats Nothing as equal to "", so both branches leave GD.ShipGroup as a string,
            ' never Nothing.
            If ShipGroup <> "" Then
                GD.ShipGroup = ShipGroup
            Else
                GD.ShipGroup = ""
            End If
        End Sub

        ''' <summary>
        ''' Leaves GD and ListMatchRes unset; callers must assign GD before either lookup method
        ''' runs.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Backing fields hold the values exactly as serialized, each defaulting to an empty string
        ''' or False.
        ''' </summary>
        Dim _input As String = ""
        Dim _sku As String = ""
        Dim category As String = ""
        Dim conditionSymeren As String = ""
        Dim conditionAmazon As String = ""
        Dim comment As String = ""
        Dim kakaku As String = ""
        Dim saitekika As String = ""
        Dim siire As String = ""
        Dim suuryou As String = ""
        Dim kagen As String = ""
        Dim jogen As String = ""
        Dim souryou As String = ""
        Dim kaigai As String = ""
        Dim isNotCvs As Boolean = False
        Dim isNotCod As Boolean = False
        Dim _asin As String = ""
        Dim title As String = ""
        Dim ranking As String = ""
        Dim JissaiSouryou As String = ""
        Dim AmazonCategory As String = ""
        Dim NewCart As String = ""
        Dim UsedCart As String = ""
        Dim Cond1 As String = ""
        Dim Price1 As String = ""
        Dim Cond2 As String = ""
        Dim Price2 As String = ""
        Dim Cond3 As String = ""
        Dim Price3 As String = ""
        Dim Cond4 As String = ""
        Dim Price4 As String = ""
        Dim Cond5 As String = ""
        Dim Price5 As String = ""
        Dim SouSyuppinsu As String = ""
        ''' <summary>
        ''' Not written by ToString, so it resets to False on reload.
        ''' </summary>
        Public isNotCompare As Boolean
        ''' <summary>
        ''' Input code used by every lookup; the setter trims it, so surrounding spaces never reach
        ''' the searches.
        ''' </summary>
        Public Property 入力 As String
            Set(Value As String)
                _input = Value.Trim
            End Set
            Get
                Return _input
            End Get
        End Property
        ''' <summary>
        ''' Written as the optional last field 39 and copied into GD.ShipGroup.
        ''' </summary>
        Public ShipGroup As String = ""


        Public Property SKU As String
            Set(Value As String)
                _sku = Value.Trim
            End Set
            Get
                Return _sku
            End Get
        End Property
        Public Property ｶﾃｺﾞﾘｰ As String
            Set(Value As String)
                category = Value.Trim
            End Set
            Get
                Return category
            End Get
        End Property
        Public Property せど楽ｺﾝﾃﾞｨｼｮﾝ As String
            Set(Value As String)
                conditionSymeren = Value.Trim
            End Set
            Get
                Return conditionSymeren
            End Get
        End Property
        Public Property Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ As String
            Set(Value As String)
                conditionAmazon = Value.Trim
            End Set
            Get
                Return conditionAmazon
            End Get
        End Property
        Public Property コメント As String
            Set(Value As String)
                ' CR-LF pairs and tabs are stripped so the comment cannot split the tab-separated
                ' record.
                comment = Value.Trim.Replace(vbCrLf, "").Replace(vbTab, "")
            End Set
            Get
                Return comment
            End Get
        End Property
        Public Property 価格 As String
            Set(Value As String)
                ' Values that are neither numeric nor empty are ignored, and the previous value is
                ' kept. For example, " 1200 " is stored as "1200", while "abc" leaves kakaku
                ' unchanged. 仕入, 数量, 下限, 上限 and 設定送料 follow the same rule.
                If IsNumeric(Value) Or Value = "" Then
                    kakaku = Value.Trim
                End If
            End Set
            Get
                Return kakaku
            End Get
        End Property
        Public Property 最適化 As String
            Set(Value As String)
                saitekika = Value.Trim
            End Set
            Get
                Return saitekika
            End Get
        End Property
        Public Property 仕入 As String
            Set(Value As String)
                If IsNumeric(Value) Or Value = "" Then
                    siire = Value.Trim
                End If
            End Set
            Get
                Return siire
            End Get
        End Property
        Public Property 数量 As String
            Set(Value As String)
                If IsNumeric(Value) Or Value = "" Then
                    suuryou = Value.Trim
                End If
            End Set
            Get
                Return suuryou
            End Get
        End Property
        Public Property 下限 As String
            Set(Value As String)
                If IsNumeric(Value) Or Value = "" Then
                    kagen = Value.Trim
                End If
            End Set
            Get
                Return kagen
            End Get
        End Property
        Public Property 上限 As String
            Set(Value As String)
                If IsNumeric(Value) Or Value = "" Then
                    jogen = Value.Trim
                End If
            End Set
            Get
                Return jogen
            End Get
        End Property
        Public Property 設定送料 As String
            Set(Value As String)
                If IsNumeric(Value) Or Value = "" Then
                    souryou = Value.Trim
                End If
            End Set
            Get
                Return souryou
            End Get
        End Property
        Public Property 海外 As String
            Set(Value As String)
                kaigai = Value.Trim
            End Set
            Get
                Return kaigai
            End Get
        End Property
        ''' <summary>
        ''' Backs field 37 of the record; 代引き below backs field 38 the same way.
        ''' </summary>
        Public Property コンビニ As Boolean
            Set(Value As Boolean)
                isNotCvs = Value
            End Set
            Get
                Return isNotCvs
            End Get
        End Property
        Public Property 代引き As Boolean
            Set(Value As Boolean)
                isNotCod = Value
            End Set
            Get
                Return isNotCod
            End Get
        End Property

        Public Property ASIN As String
            Set(Value As String)
                _asin = Value.Trim
            End Set
            Get
                Return _asin
            End Get
        End Property
        Public Property タイトル As String
            Set(Value As String)
                title = Value.Trim
            End Set
            Get
                Return title
            End Get
        End Property
        Public Property ﾗﾝｷﾝｸﾞ As String
            Set(Value As String)
                ranking = Value.Trim
            End Set
            Get
                Return ranking
            End Get
        End Property

        Public Property 総出品数 As String
            Set(Value As String)
                SouSyuppinsu = Value.Trim
            End Set
            Get
                Return SouSyuppinsu
            End Get
        End Property
        Public Property 実際送料 As String
            Set(Value As String)
                JissaiSouryou = Value.Trim
            End Set
            Get
                Return JissaiSouryou
            End Get
        End Property
        ''' <summary>
        ''' Amazon product group; the selection loops compare its trimmed value with "ebooks".
        ''' </summary>
        Public Property Aｶﾃｺﾞﾘ As String
            Set(Value As String)
                AmazonCategory = Value.Trim
            End Set
            Get
                Return AmazonCategory
            End Get
        End Property
        Public Property 新品Cart As String
            Set(Value As String)
                NewCart = Value.Trim
            End Set
            Get
                Return NewCart
            End Get
        End Property
        Public Property 中古Cart As String
            Set(Value As String)
                UsedCart = Value.Trim
            End Set
            Get
                Return UsedCart
            End Get
        End Property
        Public Property 他１ｺﾝﾃﾞ As String
            Set(Value As String)
                Cond1 = Value.Trim
            End Set
            Get
                Return Cond1
            End Get
        End Property
        Public Property 他１価格 As String
            Set(Value As String)
                Price1 = Value.Trim
            End Set
            Get
                Return Price1
            End Get
        End Property
        Public Property 他２ｺﾝﾃﾞ As String
            Set(Value As String)
                Cond2 = Value.Trim
            End Set
            Get
                Return Cond2
            End Get
        End Property
        Public Property 他２価格 As String
            Set(Value As String)
                Price2 = Value.Trim
            End Set
            Get
                Return Price2
            End Get
        End Property
        Public Property 他３ｺﾝﾃﾞ As String
            Set(Value As String)
                Cond3 = Value.Trim
            End Set
            Get
                Return Cond3
            End Get
        End Property
        Public Property 他３価格 As String
            Set(Value As String)
                Price3 = Value.Trim
            End Set
            Get
                Return Price3
            End Get
        End Property
        Public Property 他４ｺﾝﾃﾞ As String
            Set(Value As String)
                Cond4 = Value.Trim
            End Set
            Get
                Return Cond4
            End Get
        End Property
        Public Property 他４価格 As String
            Set(Value As String)
                Price4 = Value.Trim
            End Set
            Get
                Return Price4
            End Get
        End Property
        Public Property 他５ｺﾝﾃﾞ As String
            Set(Value As String)
                Cond5 = Value.Trim
            End Set
            Get
                Return Cond5
            End Get
        End Property
        Public Property 他５価格 As String
            Set(Value As String)
                Price5 = Value.Trim
            End Set
            Get
                Return Price5
            End Get
        End Property
        Public Property SameAsinCond As Boolean
            Set(Value As Boolean)
                isSameAsinCond = Value
            End Set
            Get
                Return isSameAsinCond
            End Get
        End Property

        ''' <summary>
        ''' When True, a "0" is prepended to 入力 for every id-based lookup; not written by ToString.
        ''' </summary>
        Public isJAN12 As Boolean
    End Class

    Public Class SyuppinGoodsInfoData
        Sub New()

        End Sub

    End Class
End Namespace
