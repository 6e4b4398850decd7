' Turns product-pricing API responses into plain result objects that the rest of the program reads
' by field. Each class has two ways in: a JSON path and an XML path, chosen by
' UtilSymeren.SpApiOAuthFlag. In the JSON path the body is parsed with Newtonsoft.Json first and
' with System.Text.Json if that throws, and a failure of both is logged. The two response classes
' build one result object per entry and key them by ASIN or SKU. Each result object walks its
' offers to collect sellers, an average shipping charge and the caller's own offers.
Imports Symeren.UtilSymeren

Namespace Symeren

''' <summary>
''' Flattens one competitive-pricing entry for a SKU, from either a typed Price object or an XML
''' element, into counts, cart sellers and up to three sales rankings.
''' </summary>
Public Class GetCompetitivePricingForSKUResult
    Public SKU As String
    Public status As String
    Public MarketplaceId As String
    ''' <summary>
    ''' One entry for each competitive price found, in source order.
    ''' </summary>
    Public CompetitivePrices As New List(Of CompetitivePrice)
    Public OfferListingCountAny As Integer
    Public OfferListingCountUsed As Integer
    Public OfferListingCountCollectible As Integer
    Public OfferListingCountNew As Integer
    ''' <summary>
    ''' Both cart fields stay Nothing when no competitive price with that condition exists.
    ''' </summary>
    Public CartNew As OtherSeller
    Public CartUsed As OtherSeller
    ''' <summary>
    ''' Only the first three sales rankings are kept, in the order the response lists them.
    ''' </summary>
    Public SalesRank1 As Integer
    Public ProductCategoryId1 As String
    Public SalesRank2 As Integer
    Public ProductCategoryId2 As String
    Public SalesRank3 As Integer
    Public ProductCategoryId3 As String

    ''' <summary>
    ''' Every nested part of Product is checked for Nothing before use, so a bare result with only
    ''' SKU and status still builds.
    ''' </summary>
    Public Sub New(result As Price)
        SKU = result.SellerSKU
        status = result.Status

        If Not IsNothing(result.Product) Then

            If Not IsNothing(result.Product.Identifiers) AndAlso Not IsNothing(result.Product.Identifiers.SKUIdentifier.MarketplaceId) Then
                MarketplaceId = result.Product.Identifiers.SKUIdentifier.MarketplaceId
            End If

            If Not IsNothing(result.Product.CompetitivePricing) AndAlso Not IsNothing(result.Product.CompetitivePricing.CompetitivePrices) Then
                ' Each price is wrapped in a CompetitivePrice, and its seller is then sorted by
                ' condition.
                For Each Competitive As CompetitivePriceType In result.Product.CompetitivePricing.CompetitivePrices
                    Dim CP As New CompetitivePrice(Competitive)
                    Me.CompetitivePrices.Add(CP)


                    ' Later prices overwrite earlier ones, so CartNew and CartUsed end up holding
                    ' the last new and last non-new seller in the list.
                    If CP.OSeller.isNew Then
                        Me.CartNew = CP.OSeller
                    Else
                        Me.CartUsed = CP.OSeller
                    End If

                Next
            End If


            If Not IsNothing(result.Product.CompetitivePricing) AndAlso Not IsNothing(result.Product.CompetitivePricing.NumberOfOfferListings) Then
            For Each offercount As OfferListingCountType In result.Product.CompetitivePricing.NumberOfOfferListings
                ' The match on the condition text is exact and case-sensitive, so an unlisted
                ' condition such as "Refurbished" is ignored and its counter stays 0.
                Select Case offercount.Condition
                    Case "Any"
                        ' A non-numeric count leaves the counter at its default of 0 rather than
                        ' failing the implicit Integer conversion.
                        If IsNumeric(offercount.Count) Then
                            Me.OfferListingCountAny = offercount.Count
                        End If
                    Case "Used"
                        If IsNumeric(offercount.Count) Then
                            Me.OfferListingCountUsed = offercount.Count
                        End If
                    Case "Collectible"
                        If IsNumeric(offercount.Count) Then
                            Me.OfferListingCountCollectible = offercount.Count
                        End If
                    Case "New"
                        If IsNumeric(offercount.Count) Then
                            Me.OfferListingCountNew = offercount.Count
                        End If
                End Select
            Next
            End If

            If Not IsNothing(result.Product.SalesRankings) Then
            ' The loop counter is 1-based so it can pick the target field, while the list is read
            ' at i - 1.
            For i = 1 To result.Product.SalesRankings.Count
                Dim ProductCategoryId As String = ""
                Dim Rank As String = 0

                ' A missing category id becomes an empty string and a missing rank stays 0, so the
                ' slot is still filled.
                If Not result.Product.SalesRankings(i - 1).ProductCategoryId Is Nothing Then
                    ProductCategoryId = result.Product.SalesRankings(i - 1).ProductCategoryId
                End If
                If result.Product.SalesRankings(i - 1).Rank.HasValue Then
                    Rank = result.Product.SalesRankings(i - 1).Rank.Value
                End If

                If i = 1 AndAlso IsNumeric(Rank) Then
                    Me.ProductCategoryId1 = ProductCategoryId
                    Me.SalesRank1 = Rank
                ElseIf i = 2 Then
                    Me.ProductCategoryId2 = ProductCategoryId
                    Me.SalesRank2 = Rank
                ElseIf i = 3 Then
                    Me.ProductCategoryId3 = ProductCategoryId
                    Me.SalesRank3 = Rank
                    ' Stops after the third ranking, so any further rankings are never read.
                    Exit For
                End If
            Next
            End If

        End If
    End Sub


    ''' <summary>
    ''' The XML form of the constructor above; it reads the same fields from attributes and child
    ''' elements of one result element.
    ''' </summary>
    Public Sub New(result As System.Xml.XmlElement)


        ' GetAttribute returns an empty string, not Nothing, when the attribute is absent.
        Me.SKU = result.GetAttribute("SellerSKU")
        Me.status = result.GetAttribute("status")


        ' Only the first Product element is used; GetElementsByTagName searches all descendants,
        ' not only direct children.
        If result.GetElementsByTagName("Product").Count > 0 Then

            Dim data As System.Xml.XmlElement = DirectCast(result.GetElementsByTagName("Product")(0), System.Xml.XmlElement)

            If data.GetElementsByTagName("Identifiers").Count > 0 Then
                Dim Identifiers As System.Xml.XmlElement = DirectCast(data.GetElementsByTagName("Identifiers")(0), System.Xml.XmlElement)

                If Identifiers.GetElementsByTagName("MarketplaceId").Count > 0 Then
                    Me.MarketplaceId = Identifiers.GetElementsByTagName("MarketplaceId")(0).InnerText
                End If
            End If

            If data.GetElementsByTagName("CompetitivePrices").Count > 0 Then

                Dim CompetitivePricesEl As System.Xml.XmlElement = DirectCast(data.GetElementsByTagName("CompetitivePrices")(0), System.Xml.XmlElement)
                ' Each CompetitivePrice element under the first CompetitivePrices block becomes
                ' one entry, and the cart seller for its condition is overwritten as in the typed
                ' constructor.
                For Each el As System.Xml.XmlElement In CompetitivePricesEl.GetElementsByTagName("CompetitivePrice")
                    Dim CP As New CompetitivePrice(el)
                    Me.CompetitivePrices.Add(CP)


                    If CP.OSeller.isNew Then
                        Me.CartNew = CP.OSeller
                    Else
                        Me.CartUsed = CP.OSeller
                    End If
                Next


            End If

        End If

        ' Counts are searched across the whole result element rather than inside Product. The
        ' InnerText is converted to Integer implicitly after the IsNumeric check, so "12" gives
        ' 12.
        For Each OfferListingCount As System.Xml.XmlElement In result.GetElementsByTagName("OfferListingCount")
            Select Case OfferListingCount.GetAttribute("condition")
                Case "Any"
                    If IsNumeric(OfferListingCount.InnerText) Then
                        Me.OfferListingCountAny = OfferListingCount.InnerText
                    End If
                Case "Used"
                    If IsNumeric(OfferListingCount.InnerText) Then
                        Me.OfferListingCountUsed = OfferListingCount.InnerText
                    End If
                Case "Collectible"
                    If IsNumeric(OfferListingCount.InnerText) Then
                        Me.OfferListingCountCollectible = OfferListingCount.InnerText
                    End If
                Case "New"
                    If IsNumeric(OfferListingCount.InnerText) Then
                        Me.OfferListingCountNew = OfferListingCount.InnerText
                    End If
            End Select
        Next

        ' The SalesRank node list is fetched again on each access. Ranking i is read at index i -
        ' 1, and the loop ends after the third.
        For i = 1 To result.GetElementsByTagName("SalesRank").Count
            Dim ProductCategoryId As String = ""
            Dim Rank As String = 0
            If DirectCast(result.GetElementsByTagName("SalesRank")(i - 1), System.Xml.XmlElement).GetElementsByTagName("ProductCategoryId").Count > 0 Then
                ProductCategoryId = DirectCast(result.GetElementsByTagName("SalesRank")(i - 1), System.Xml.XmlElement).GetElementsByTagName("ProductCategoryId")(0).InnerText
            End If
            If DirectCast(result.GetElementsByTagName("SalesRank")(i - 1), System.Xml.XmlElement).GetElementsByTagName("Rank").Count > 0 Then
                Rank = DirectCast(result.GetElementsByTagName("SalesRank")(i - 1), System.Xml.XmlElement).GetElementsByTagName("Rank")(0).InnerText
            End If

            ' A rank is text here, so "1534" is stored as 1534 in SalesRank1.
            If i = 1 AndAlso IsNumeric(Rank) Then
                Me.ProductCategoryId1 = ProductCategoryId
                Me.SalesRank1 = Rank
            ElseIf i = 2 Then
                Me.ProductCategoryId2 = ProductCategoryId
                Me.SalesRank2 = Rank
            ElseIf i = 3 Then
                Me.ProductCategoryId3 = ProductCategoryId
                Me.SalesRank3 = Rank
                Exit For
            End If
        Next


    End Sub
End Class


''' <summary>
''' GetLowestOfferListingsForASINのレスポンスを格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class GetLowestOfferListingsForASINResponse

    ''' <summary>
    ''' SKU をKeyにする Dictionaryタイプでのレスポンス
    ''' </summary>
    ''' <remarks></remarks>
    Public ResultDic As New Dictionary(Of String, GetLowestOfferListingsForASINResult)

    ''' <summary>
    ''' Xmlそのものを格納する
    ''' </summary>
    ''' <remarks></remarks>
    Public responseBody As String

    ''' <summary>
    ''' Rebuilds a new instance by reparsing the saved body, so the copy shares no objects with this
    ''' one. It relies on responseBody being kept and on SpApiOAuthFlag still choosing the same
    ''' format.
    ''' </summary>
    Public Function DeepCopy() As GetLowestOfferListingsForASINResponse
        Return New GetLowestOfferListingsForASINResponse(Me.responseBody)
    End Function


    ''' <summary>
    ''' Builds ResultDic from either a JSON array of GetOffersResult or an XML document. The format
    ''' is picked by the flag at the moment of construction.
    ''' </summary>
    Public Sub New(_responseBody As String)
        responseBody = _responseBody
        If UtilSymeren.SpApiOAuthFlag Then

            Dim jsonResult As List(Of GetOffersResult)
            ' When both parsers throw, jsonResult stays Nothing, the error and body are logged,
            ' and ResultDic stays empty without an exception reaching the caller.
            Try
                jsonResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of GetOffersResult))(_responseBody)
            Catch ex As Exception
                Try
                    jsonResult = System.Text.Json.JsonSerializer.Deserialize(Of List(Of GetOffersResult))(_responseBody)
                Catch ex2 As Exception
                    UtilSymeren.ErrorLog("json parse error: " & ex2.Message & vbCrLf & _responseBody, True)

                End Try
            End Try


            If jsonResult IsNot Nothing Then

                'ASINの先頭のゼロを復活させる
                For Each Data As GetOffersResult In jsonResult
                    ' Example: an ASIN that arrived as "123456789" (9 characters) becomes
                    ' "0123456789"; one already 10 long is left unchanged.
                    If Data.ASIN.Length < 10 Then
                        Data.ASIN = Data.ASIN.PadLeft(10, "0")
                    End If
                Next

                ' Padding runs in a separate pass first, so each result is keyed by its
                ' 10-character ASIN.
                For Each Data As GetOffersResult In jsonResult
                    Dim Result As New GetLowestOfferListingsForASINResult(Data)
                    ' Dictionary.Add throws if two entries share an ASIN.
                    Me.ResultDic.Add(Result.ASIN, Result)
                Next
            End If
        Else
            'xml
            Dim xml As New System.Xml.XmlDataDocument
            ' LoadXml throws on a malformed body; nothing here catches it.
            xml.LoadXml(responseBody)
            ' One result per GetLowestOfferListingsForASINResult element, keyed by its ASIN
            ' attribute, with the same duplicate-key rule as the JSON path.
            For Each el As System.Xml.XmlElement In xml.GetElementsByTagName("GetLowestOfferListingsForASINResult")
                Dim Result As New GetLowestOfferListingsForASINResult(el)
                Me.ResultDic.Add(Result.ASIN, Result)
            Next

        End If

    End Sub

End Class


''' <summary>
''' GetLowestOfferListingsForSKUのレスポンスを格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class GetLowestOfferListingsForSKUResponse

    ''' <summary>
    ''' SKU をKeyにする Dictionaryタイプでのレスポンス
    ''' </summary>
    ''' <remarks></remarks>
    Public ResultDic As New Dictionary(Of String, GetLowestOfferListingsForSKUResult)

    ''' <summary>
    ''' Xmlそのものを格納する
    ''' </summary>
    ''' <remarks></remarks>
    Public responseBody As String

    ''' <summary>
    ''' Same shape as the ASIN response, but the JSON is an array of GetOffersResponse wrappers,
    ''' each holding either a payload or errors, and results are keyed by SKU.
    ''' </summary>
    Public Sub New(_responseBody As String)
        responseBody = _responseBody

        If UtilSymeren.SpApiOAuthFlag Then
            ' In the JSON path the stored body is cleared, so responseBody holds the raw text only
            ' for XML responses.
            responseBody = String.Empty
            Dim jsonResult2 As List(Of GetOffersResponse)
            Try
                jsonResult2 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of GetOffersResponse))(_responseBody)
            Catch ex As Exception
                Try
                    jsonResult2 = System.Text.Json.JsonSerializer.Deserialize(Of List(Of GetOffersResponse))(_responseBody)
                Catch ex2 As Exception
                    UtilSymeren.ErrorLog("json parse error: " & ex2.Message & vbCrLf & _responseBody, True)

                End Try
            End Try

            If jsonResult2 IsNot Nothing Then

                ' Collects only the payloads of wrappers without errors; failed entries feed the
                ' error SKU list instead.
                Dim jsonResult As New List(Of GetOffersResult)

                For Each res As GetOffersResponse In jsonResult2

                    If res.Errors Is Nothing Then

                        jsonResult.Add(res.Payload)

                    Else

                        ' Only the first error is looked at. Its message is split on spaces and
                        ' the first word is taken as the SKU, which assumes the message starts
                        ' with it.
                        If res.Errors(0).Code.Contains("InvalidInput") Then
                            frmPriceChgMWS.ErrorSKUList.Add(res.Errors(0).Message.Split(" ")(0))
                            ' Deduplicating after each add keeps the shared ErrorSKUList on
                            ' frmPriceChgMWS free of repeats across calls and responses.
                            frmPriceChgMWS.ErrorSKUList = frmPriceChgMWS.ErrorSKUList.Distinct().ToList()
                        End If

                    End If

                Next


                If Not jsonResult Is Nothing Then
                    For Each Result In jsonResult
                        ' A wrapper with no errors can still carry a Nothing payload; such entries
                        ' are skipped.
                        If Result IsNot Nothing Then
                            Dim GLR As New GetLowestOfferListingsForSKUResult(Result)
                            ' Dictionary.Add throws if two payloads have the same SKU.
                            Me.ResultDic.Add(GLR.SKU, GLR)
                        End If
                    Next
                End If
            End If
        Else
            'xml
            Dim xml As New System.Xml.XmlDataDocument
            xml.LoadXml(responseBody)
            ' One result per GetLowestOfferListingsForSKUResult element, keyed by its SellerSKU
            ' attribute.
            For Each el As System.Xml.XmlElement In xml.GetElementsByTagName("GetLowestOfferListingsForSKUResult")
                Dim Result As New GetLowestOfferListingsForSKUResult(el)
                Me.ResultDic.Add(Result.SKU, Result)
            Next
        End If


    End Sub

End Class

''' <summary>
''' GetLowestOfferListingsForASINレスポンスの一部を表現したクラス
''' </summary>
''' <remarks></remarks>
Public Class GetLowestOfferListingsForASINResult

    ''' <summary>
    ''' ASIN
    ''' </summary>
    ''' <remarks></remarks>
    Public ASIN As String

    ''' <summary>
    ''' status
    ''' </summary>
    ''' <remarks></remarks>
    Public status As String

    ''' <summary>
    ''' AllOfferListingsConsidered
    ''' </summary>
    ''' <remarks></remarks>
    Public AllOfferListingsConsidered As Boolean

    ''' <summary>
    ''' MarketplaceId
    ''' </summary>
    ''' <remarks></remarks>
    Public MarketplaceId As String

    ''' <summary>
    ''' 各々のオファー（出品）情報
    ''' </summary>
    ''' <remarks></remarks>
    Public LowestOfferListings As New List(Of LowestOfferListing)

    ''' <summary>
    ''' Holds the seller of each offer in offer order. It may gain one extra copy of the first
    ''' seller (see the end of each constructor).
    ''' </summary>
    Public OtherSellerList As New List(Of OtherSeller)

    ''' <summary>
    ''' Average shipping over offers whose shipping is above zero; 0 when no offer charges shipping.
    ''' </summary>
    Public ShippingPrice As Integer

    ''' <summary>
    ''' Filled only by the JSON constructor.
    ''' </summary>
    Public MyOfferList As New List(Of LowestOfferListing)

    ''' <summary>
    ''' A copy of the typed source, kept so DeepCopy can rebuild this object.
    ''' </summary>
    Private src As GetOffersResult

    ''' <summary>
    ''' The XML source element, kept so DeepCopy can rebuild this object from a clone of it.
    ''' </summary>
    Private srcXml As System.Xml.XmlElement


    ''' <summary>
    ''' Builds a new instance from whichever source was kept: a deep clone of the XML node, or else
    ''' the stored typed copy.
    ''' </summary>
    Public Function DeepCopy() As GetLowestOfferListingsForASINResult
        If Me.src Is Nothing AndAlso Me.srcXml IsNot Nothing Then
            Return New GetLowestOfferListingsForASINResult(DirectCast(Me.srcXml.CloneNode(True), System.Xml.XmlElement))
        End If
        Return New GetLowestOfferListingsForASINResult(Me.src)
    End Function


    Public Sub New(result As GetOffersResult)

        ' src is set only by this constructor, and DeepCopy rebuilds from it (or from srcXml for
        ' results built from XML).
        src = result.DeepCopy

        ASIN = result.ASIN
        status = result.Status


        If Not IsNothing(result.Identifier) Then

            If Not IsNothing(result.Identifier.MarketplaceId) Then
                MarketplaceId = result.Identifier.MarketplaceId
            End If


        End If

        If Not IsNothing(result.Offers) Then

            ' ShippingCount counts only the offers that charge shipping, so free-shipping offers
            ' do not pull the average down.
            Dim ShippingCount As Integer = 0

            ShippingPrice = 0
            For Each OffersItem As OfferDetail In result.Offers
                ' The item condition is taken from the whole result, not from each offer, so every
                ' listing gets the same condition text.
                Dim LOF As New LowestOfferListing(OffersItem, result.ItemCondition.ToString)

                If LOF.Shipping > 0 Then
                    ShippingCount += 1
                    ShippingPrice += LOF.Shipping
                End If

                LowestOfferListings.Add(LOF)
                OtherSellerList.Add(LOF.OSeller)

                ' And evaluates both sides. An offer goes into MyOfferList only when it is flagged
                ' as the caller's own and its seller ID also equals UtilSymeren.SellerID. The XML
                ' constructors never fill MyOfferList.
                If LOF.MyOffer And LOF.sellID = UtilSymeren.SellerID Then
                    MyOfferList.Add(LOF)
                End If
            Next

            ' Example: shipping values 300, 500 and 0 give count 2 and sum 800, so the average is
            ' 400. The quotient is converted back to Integer with rounding, not truncation.
            If ShippingCount > 0 Then
                ShippingPrice = ShippingPrice / ShippingCount
            End If

            ' When the first seller is marked as one of several offers at the lowest price, the
            ' list is made to show that price twice at the top. A single seller is duplicated;
            ' with prices 1000 and 1200 the first is inserted again, giving 1000, 1000, 1200; if
            ' the second already equals 1000, nothing changes.
            If Me.OtherSellerList.Count > 0 AndAlso Me.OtherSellerList(0).isMultipleOffersAtLowestPrice Then
                If Me.OtherSellerList.Count = 1 Then
                    Me.OtherSellerList.Add(Me.OtherSellerList(0))
                ElseIf Me.OtherSellerList.Count > 1 Then
                    If Not Me.OtherSellerList(0).Price = Me.OtherSellerList(1).Price Then
                        Me.OtherSellerList.Insert(1, Me.OtherSellerList(0))
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' The XML counterpart of the constructor above. It leaves src Nothing, which is what sends
    ''' DeepCopy down the clone-the-node branch.
    ''' </summary>
    Public Sub New(result As System.Xml.XmlElement)

        ' Keeps a reference to the caller's element, not a copy; DeepCopy clones it only when it
        ' is called.
        srcXml = result

        ASIN = result.GetAttribute("ASIN")
        status = result.GetAttribute("status")

        ' AndAlso keeps the index from being read when the element is missing. The text is
        ' lower-cased first, so "True" and "true" both count.
        AllOfferListingsConsidered = IIf(result.GetElementsByTagName("AllOfferListingsConsidered").Count > 0 AndAlso result.GetElementsByTagName("AllOfferListingsConsidered")(0).InnerText.ToLower = "true", True, False)


        If result.GetElementsByTagName("Product").Count > 0 Then

            Dim data As System.Xml.XmlElement = DirectCast(result.GetElementsByTagName("Product")(0), System.Xml.XmlElement)

            If data.GetElementsByTagName("Identifiers").Count > 0 Then
                Dim Identifiers As System.Xml.XmlElement = DirectCast(data.GetElementsByTagName("Identifiers")(0), System.Xml.XmlElement)

                If Identifiers.GetElementsByTagName("MarketplaceId").Count > 0 Then
                    Me.MarketplaceId = Identifiers.GetElementsByTagName("MarketplaceId")(0).InnerText
                End If
            End If

            ' Only the first LowestOfferListings block is read; each LowestOfferListing inside it
            ' becomes one listing and one seller.
            If data.GetElementsByTagName("LowestOfferListings").Count > 0 Then

                Dim LowestOfferListingsEl As System.Xml.XmlElement = DirectCast(data.GetElementsByTagName("LowestOfferListings")(0), System.Xml.XmlElement)

                Dim ShippingCount As Integer = 0

                ShippingPrice = 0
                For Each el As System.Xml.XmlElement In LowestOfferListingsEl.GetElementsByTagName("LowestOfferListing")
                    Dim LOF As New LowestOfferListing(el)

                    If LOF.Shipping > 0 Then
                        ShippingCount += 1
                        ShippingPrice += LOF.Shipping
                    End If

                    LowestOfferListings.Add(LOF)
                    OtherSellerList.Add(LOF.OSeller)
                Next

                ' Same averaging rule as the typed constructor: zero-shipping listings are left
                ' out of both sum and count.
                If ShippingCount > 0 Then
                    ShippingPrice = ShippingPrice / ShippingCount
                End If

                ' Same lowest-price duplication as the typed constructor, applied to the XML-built
                ' seller list.
                If Me.OtherSellerList.Count > 0 AndAlso Me.OtherSellerList(0).isMultipleOffersAtLowestPrice Then
                    If Me.OtherSellerList.Count = 1 Then
                        Me.OtherSellerList.Add(Me.OtherSellerList(0))
                    ElseIf Me.OtherSellerList.Count > 1 Then
                        If Not Me.OtherSellerList(0).Price = Me.OtherSellerList(1).Price Then
                            Me.OtherSellerList.Insert(1, Me.OtherSellerList(0))
                        End If
                    End If
                End If

            End If

        End If

    End Sub

End Class


''' <summary>
''' GetLowestOfferListingsForSKUレスポンスの一部を表現したクラス
''' </summary>
''' <remarks></remarks>
Public Class GetLowestOfferListingsForSKUResult

    ''' <summary>
    ''' SKU
    ''' </summary>
    ''' <remarks></remarks>
    Public SKU As String

    ''' <summary>
    ''' status
    ''' </summary>
    ''' <remarks></remarks>
    Public status As String

    ''' <summary>
    ''' AllOfferListingsConsidered
    ''' </summary>
    ''' <remarks></remarks>
    Public AllOfferListingsConsidered As Boolean

    ''' <summary>
    ''' MarketplaceId
    ''' </summary>
    ''' <remarks></remarks>
    Public MarketplaceId As String

    ''' <summary>
    ''' 各々のオファー（出品情報）
    ''' </summary>
    ''' <remarks></remarks>
    Public LowestOfferListings As New List(Of LowestOfferListing)

    Public OtherSellerList As New List(Of OtherSeller)

    Public ShippingPrice As Integer

    ''' <summary>
    ''' The ASIN of the product this SKU maps to.
    ''' </summary>
    Public AmazonAsin As String

    Public MyOfferList As New List(Of LowestOfferListing)

    ''' <summary>
    ''' Mirrors the ASIN result's typed constructor, but keys on SKU, records the product ASIN, and
    ''' keeps no source copy, so this class has no DeepCopy.
    ''' </summary>
    Public Sub New(result As GetOffersResult)
        SKU = result.SKU
        status = result.Status
        AmazonAsin = result.ASIN


        If Not IsNothing(result.Identifier) Then

            If Not IsNothing(result.Identifier.MarketplaceId) Then
                MarketplaceId = result.Identifier.MarketplaceId
            End If


        End If

        If Not IsNothing(result.Offers) Then
            Dim ShippingCount As Integer = 0

            ShippingPrice = 0

            For Each OffersItem As OfferDetail In result.Offers
                Dim LOF As New LowestOfferListing(OffersItem, result.ItemCondition.ToString)
                If LOF.Shipping > 0 Then
                    ShippingCount += 1
                    ShippingPrice += LOF.Shipping
                End If
                LowestOfferListings.Add(LOF)
                OtherSellerList.Add(LOF.OSeller)

                ' As in the ASIN result, both flags must hold for an offer to count as the
                ' caller's own.
                If LOF.MyOffer And LOF.sellID = UtilSymeren.SellerID Then
                    MyOfferList.Add(LOF)
                End If

            Next

            If ShippingCount > 0 Then
                ShippingPrice = ShippingPrice / ShippingCount
            End If

            ' Puts the first seller's lowest price twice at the top of the list when that seller
            ' is marked as one of several at that price, by the same rule as the ASIN result.
            If Me.OtherSellerList.Count > 0 AndAlso Me.OtherSellerList(0).isMultipleOffersAtLowestPrice Then
                If Me.OtherSellerList.Count = 1 Then
                    Me.OtherSellerList.Add(Me.OtherSellerList(0))
                ElseIf Me.OtherSellerList.Count > 1 Then
                    If Not Me.OtherSellerList(0).Price = Me.OtherSellerList(1).Price Then
                        Me.OtherSellerList.Insert(1, Me.OtherSellerList(0))
                    End If
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Reads the SellerSKU attribute as the key. It takes the product ASIN from the first ASIN
    ''' element under the first Identifiers element of the first Product.
    ''' </summary>
    Public Sub New(result As System.Xml.XmlElement)


        Me.SKU = result.GetAttribute("SellerSKU")
        Me.status = result.GetAttribute("status")

        Me.AllOfferListingsConsidered = IIf(result.GetElementsByTagName("AllOfferListingsConsidered").Count > 0 AndAlso result.GetElementsByTagName("AllOfferListingsConsidered")(0).InnerText.ToLower = "true", True, False)


        If result.GetElementsByTagName("Product").Count > 0 Then

            Dim data As System.Xml.XmlElement = DirectCast(result.GetElementsByTagName("Product")(0), System.Xml.XmlElement)

            Me.AmazonAsin = DirectCast(data.GetElementsByTagName("Identifiers")(0), System.Xml.XmlElement).GetElementsByTagName("ASIN")(0).InnerText

            If data.GetElementsByTagName("Identifiers").Count > 0 Then
                Dim Identifiers As System.Xml.XmlElement = DirectCast(data.GetElementsByTagName("Identifiers")(0), System.Xml.XmlElement)

                If Identifiers.GetElementsByTagName("MarketplaceId").Count > 0 Then
                    Me.MarketplaceId = Identifiers.GetElementsByTagName("MarketplaceId")(0).InnerText
                End If
            End If

            If data.GetElementsByTagName("LowestOfferListings").Count > 0 Then

                Dim LowestOfferListingsEl As System.Xml.XmlElement = DirectCast(data.GetElementsByTagName("LowestOfferListings")(0), System.Xml.XmlElement)

                Dim ShippingCount As Integer = 0

                ShippingPrice = 0
                For Each el As System.Xml.XmlElement In LowestOfferListingsEl.GetElementsByTagName("LowestOfferListing")
                    Dim LOF As New LowestOfferListing(el)
                    If LOF.Shipping > 0 Then
                        ShippingCount += 1
                        ShippingPrice += LOF.Shipping
                    End If
                    LowestOfferListings.Add(LOF)
                    OtherSellerList.Add(LOF.OSeller)
                Next

                If ShippingCount > 0 Then
                    ShippingPrice = ShippingPrice / ShippingCount
                End If

                If Me.OtherSellerList.Count > 0 AndAlso Me.OtherSellerList(0).isMultipleOffersAtLowestPrice Then
                    If Me.OtherSellerList.Count = 1 Then
                        Me.OtherSellerList.Add(Me.OtherSellerList(0))
                    ElseIf Me.OtherSellerList.Count > 1 Then
                        If Not Me.OtherSellerList(0).Price = Me.OtherSellerList(1).Price Then
                            Me.OtherSellerList.Insert(1, Me.OtherSellerList(0))
                        End If
                    End If
                End If
            End If

        End If

    End Sub
End Class

''' <summary>
''' ListMatchingProductsのレスポンスを格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class ListMatchingProductsResponse

    ''' <summary>
    ''' MatchingProductの一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public Products As New List(Of Product)

    ''' <summary>
    ''' Xmlそのものを格納する
    ''' </summary>
    ''' <remarks></remarks>
    Public responseBody As String

    Public Sub New(_responseBody As String, input As String)


        ' With the trimmed length check below, this decides whether the search text is itself a
        ' 10-character alphanumeric ASIN; IsMatch alone would also accept a longer string that
        ' contains one.
        Dim reg = New System.Text.RegularExpressions.Regex("[a-zA-Z0-9]{10,10}")
        Dim IsASIN As Boolean

        ' Example: "B00ABC1234" counts as an ASIN, while "4901234567890" (13 characters) does not.
        If input.Trim.Length = 10 AndAlso reg.IsMatch(input) Then
            IsASIN = True
        End If


        responseBody = _responseBody

        If UtilSymeren.SpApiOAuthFlag Then

            Dim jsonResult As List(Of Item)

            ' A body of exactly "<a/>" is treated as an empty result rather than passed to the
            ' JSON parsers.
            If ("<a/>").Equals(_responseBody) Then
                jsonResult = New List(Of Item)
            Else
                Try
                    jsonResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Item))(_responseBody)
                Catch ex As Exception
                    Try
                        jsonResult = System.Text.Json.JsonSerializer.Deserialize(Of List(Of Item))(_responseBody)
                    Catch ex2 As Exception
                        UtilSymeren.ErrorLog("json parse error: " & ex2.Message & vbCrLf & _responseBody, True)

                    End Try
                End Try
            End If

            ' When both parsers fail, Products stays empty.
            If jsonResult IsNot Nothing Then

                For Each match In jsonResult
                    Dim MP As New Product(match)

                    '先頭のアイテムを選択チェックする
                    If Products.Count = 0 Then
                        ' Any product built while Products is still empty gets isCheck set, so the
                        ' first product actually kept is the checked one even if earlier ones were
                        ' filtered out.
                        MP.isCheck = True
                    End If

                    ' For an ASIN search only products with exactly that ASIN are kept; for any
                    ' other search every product is kept. Or evaluates both sides here.
                    If Not IsASIN Or (IsASIN AndAlso MP.ASIN = input.Trim) Then
                        Products.Add(MP)
                    End If
                Next
            End If
        Else
            Dim xml As New System.Xml.XmlDataDocument
            xml.LoadXml(responseBody)
            ' Every Product element in the document becomes a candidate and goes through the same
            ' check-first and ASIN filter rules as the JSON path.
            For Each el As System.Xml.XmlElement In xml.GetElementsByTagName("Product")
                Dim MP As New Product(el)

                '先頭のアイテムを選択チェックする
                If Products.Count = 0 Then
                    MP.isCheck = True
                End If

                If Not IsASIN Or (IsASIN AndAlso MP.ASIN = input.Trim) Then
                    Products.Add(MP)
                End If
            Next

        End If

    End Sub
End Class

End Namespace
