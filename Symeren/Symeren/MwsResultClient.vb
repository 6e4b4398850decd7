' Turns marketplace competitive-pricing responses into pricing objects, reading JSON or XML
' depending on UtilSymeren.SpApiOAuthFlag. A response class parses the body, builds one result
' object per product entry and stores it in ResultDic, keyed by ASIN or SKU. Each ASIN result
' walks its competitive prices and wraps each in a CompetitivePrice, which normalises the amounts
' and builds an OtherSeller. Each ASIN result also collects offer counts by condition and up to
' three sales ranks. MwsResultClient adds two small helpers, one for a sort price and one for a
' points label.
Imports Newtonsoft.Json
Imports System.Xml
Namespace Symeren
Public Class MwsResultClient
    ''' <summary>
    ''' Sort key for a seller: item price plus shipping, so 1500 and 350 give 1850.
    ''' </summary>
    Shared Function CreateSortPrice(result As OtherSeller) As Integer
        Return result.Price + result.ShippingPrice
    End Function
    ''' <summary>
    ''' Formats a points value for display: 30 gives " 30pt", with a leading space so it can be
    ''' appended to other text, while 0 or any negative value gives an empty string.
    ''' </summary>
    Public Shared Function ShowAmazonPoint(amazponPoint As Integer) As String
        If amazponPoint > 0 Then
            Return " " & CStr(amazponPoint) & "pt"
        Else
            Return String.Empty
        End If
    End Function
End Class

#Region "class"

''' <summary>
''' Normalises one competitive price entry, taken from either the JSON model or an XML element, into
''' integer amounts and validity flags. It also builds an OtherSeller that carries the same price
''' data in the shape used for other sellers. Both constructors follow the same steps in the same
''' order.
''' </summary>
Public Class CompetitivePrice
    Public OSeller As OtherSeller
    Public belongsToRequester As Boolean
    Public condition As String
    Public subcondition As String

    Public CompetitivePriceId As Integer
    Public LandedPrice As Integer
    Public ListingPrice As Integer
    Public Shipping As Integer
    Public AmazonPoint As Integer
    ''' <summary>
    ''' isPriceOK becomes True only when listing price, shipping and landed price were all present
    ''' in the input.
    ''' </summary>
    Public isPriceOK As Boolean
    Public isLandedPriceOK As Boolean
    Public isListingPriceOK As Boolean
    Public isShipping As Boolean

    Public Sub New(Competitive As CompetitivePriceType)
        belongsToRequester = Competitive.BelongsToRequester
        condition = Competitive.Condition
        subcondition = Competitive.Subcondition

        ' The id is copied only when it is present and numeric; otherwise it stays 0.
        If Not IsNothing(Competitive.CompetitivePriceId) AndAlso IsNumeric(Competitive.CompetitivePriceId) Then
            CompetitivePriceId = Competitive.CompetitivePriceId
        End If

        If Not IsNothing(Competitive.Price) Then
            If Not IsNothing(Competitive.Price.ListingPrice) AndAlso _
               Not IsNothing(Competitive.Price.ListingPrice.Amount) Then
                ' An amount whose text is longer than 12 characters is replaced by 999999999
                ' instead of being converted; shorter amounts are converted to Integer on
                ' assignment.
                If CStr(Competitive.Price.ListingPrice.Amount).Length > 12 Then
                    ListingPrice = 999999999
                    isListingPriceOK = True
                Else
                    ListingPrice = Competitive.Price.ListingPrice.Amount
                    isListingPriceOK = True
                End If
            End If
            If Not IsNothing(Competitive.Price.Shipping) AndAlso _
               Not IsNothing(Competitive.Price.Shipping.Amount) Then
                If CStr(Competitive.Price.Shipping.Amount).Length > 12 Then
                    Shipping = 999999999
                    isShipping = True
                Else
                    Shipping = Competitive.Price.Shipping.Amount
                    isShipping = True
                End If
            End If
            ' This step must come after listing price and shipping are read, because an over-long
            ' landed price is rebuilt as their sum: listing 2000 plus shipping 400 gives 2400. If
            ' either of them was absent, it counts as 0.
            If Not IsNothing(Competitive.Price.LandedPrice) AndAlso _
               Not IsNothing(Competitive.Price.LandedPrice.Amount) Then
                If CStr(Competitive.Price.LandedPrice.Amount).Length > 12 Then
                    LandedPrice = ListingPrice + Shipping
                    isLandedPriceOK = True
                Else
                    LandedPrice = Competitive.Price.LandedPrice.Amount
                    isLandedPriceOK = True
                End If
            End If


            ' Points are read only when a Price block exists; a missing Points or PointsNumber
            ' leaves AmazonPoint at 0.
            If Not IsNothing(Competitive.Price.Points) Then
                If Not IsNothing(Competitive.Price.Points.PointsNumber) Then
                    AmazonPoint = Competitive.Price.Points.PointsNumber
                End If
            End If
        End If
        ' The seller built here is always flagged as super-saver eligible and in the cart,
        ' whatever the input.
        OSeller = New OtherSeller
        OSeller.Price = ListingPrice
        OSeller.IsEligibleForSuperSaverShipping = True
        OSeller.isCart = True
        ' Zero shipping marks the seller as FBA, including shipping that is absent from the input;
        ' any positive shipping marks it as not FBA.
        If Shipping > 0 Then
            OSeller.IsFBA = False
        Else
            OSeller.IsFBA = True
        End If
        OSeller.Totalprice = ListingPrice + Shipping
        OSeller.ShippingPrice = Shipping
        OSeller.AmazonPoint = AmazonPoint
        ' Only the exact strings "New" and "Used" set isNew; any other condition leaves it
        ' untouched.
        If condition = "New" Then
            OSeller.isNew = True
        ElseIf condition = "Used" Then
            OSeller.isNew = False
        End If
        If Me.isLandedPriceOK And Me.isListingPriceOK And Me.isShipping Then
            Me.isPriceOK = True
        Else
            Me.isPriceOK = False
        End If
        OSeller.isPriceOK = Me.isPriceOK
        OSeller.isbelongsToRequester = Me.belongsToRequester
        UtilSymeren.getCondition(condition, subcondition, _
                                  OSeller.ConditionAmazon, OSeller.ConditionSymeren, OSeller.UorC)
    End Sub
    Public Sub New(Competitive As XmlElement)
        ' The attribute is compared in lower case, so "True" and "TRUE" both count. A missing
        ' attribute yields an empty string and therefore False.
        belongsToRequester = IIf(Competitive.GetAttribute("belongsToRequester").ToLower = "true", True, False)
        condition = Competitive.GetAttribute("condition")
        subcondition = Competitive.GetAttribute("subcondition")
        ' GetElementsByTagName searches all descendants, so the first CompetitivePriceId anywhere
        ' under this element is used. Non-numeric text leaves the id at 0.
        If Competitive.GetElementsByTagName("CompetitivePriceId").Count > 0 Then
            If IsNumeric(Competitive.GetElementsByTagName("CompetitivePriceId")(0).InnerText) Then
                CompetitivePriceId = Competitive.GetElementsByTagName("CompetitivePriceId")(0).InnerText
            End If
        End If


        Dim nodeListPoint As Xml.XmlNodeList
        If Competitive.GetElementsByTagName("Price").Count > 0 Then
            If CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice").Count > 0 AndAlso _
               CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice")(0), XmlElement).GetElementsByTagName("Amount").Count > 0 Then
                If CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText.Length > 12 Then
                    ListingPrice = 999999999
                    isListingPriceOK = True
                Else
                    ListingPrice = CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText
                    isListingPriceOK = True
                End If
            End If

            If CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping").Count > 0 AndAlso _
               CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping")(0), XmlElement).GetElementsByTagName("Amount").Count > 0 Then
                If CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText.Length > 12 Then
                    Shipping = 999999999
                    isShipping = True
                Else
                    Shipping = CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText
                    isShipping = True
                End If
            End If

            If CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice").Count > 0 AndAlso _
               CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice")(0), XmlElement).GetElementsByTagName("Amount").Count > 0 Then
                If CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText.Length > 12 Then
                    LandedPrice = ListingPrice + Shipping
                    isLandedPriceOK = True
                Else
                    LandedPrice = CType(CType(Competitive.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText
                    isLandedPriceOK = True
                End If
            End If


            ' PointsNumber is searched across the whole element, not only inside Price. Its first
            ' match is converted with CType, which throws for text that is not a number.
            nodeListPoint = Competitive.GetElementsByTagName("PointsNumber")
            If nodeListPoint.Count > 0 Then
                AmazonPoint = CType(nodeListPoint(0).InnerText, Integer)
            End If
        End If

        ' From here on, the XML path repeats the JSON constructor's seller setup step for step.
        OSeller = New OtherSeller
        OSeller.Price = ListingPrice
        OSeller.IsEligibleForSuperSaverShipping = True
        OSeller.isCart = True
        If Shipping > 0 Then
            OSeller.IsFBA = False
        Else
            OSeller.IsFBA = True
        End If
        OSeller.Totalprice = ListingPrice + Shipping
        OSeller.ShippingPrice = Shipping
        OSeller.AmazonPoint = AmazonPoint
        If condition = "New" Then
            OSeller.isNew = True
        ElseIf condition = "Used" Then
            OSeller.isNew = False
        End If
        If Me.isLandedPriceOK And Me.isListingPriceOK And Me.isShipping Then
            Me.isPriceOK = True
        Else
            Me.isPriceOK = False
        End If
        OSeller.isPriceOK = Me.isPriceOK
        OSeller.isbelongsToRequester = Me.belongsToRequester
        UtilSymeren.getCondition(condition, subcondition, _
                                  OSeller.ConditionAmazon, OSeller.ConditionSymeren, OSeller.UorC)
    End Sub
End Class

''' <summary>
''' GetCompetitivePricingForASINResponseの結果
''' </summary>
''' <remarks></remarks>
Public Class GetCompetitivePricingForASINResponse
    ''' <summary>
    ''' Keeps the raw body for callers; ResultDic maps each ASIN to its parsed result.
    ''' </summary>
    Public responseBody As String
    Public ResultDic As New Dictionary(Of String, GetCompetitivePricingForASINResult)
    Public result As GetCompetitivePricingForASINResult
    Public Sub New(_responseBody As String)
        responseBody = _responseBody
        ' When the flag is set, the body is read as JSON; otherwise it is treated as XML.
        If UtilSymeren.SpApiOAuthFlag Then
            Dim doc As List(Of Price)
            Try
                ' Newtonsoft is tried first, and System.Text.Json only if Newtonsoft throws. If
                ' both fail, the error and the body are logged and doc stays Nothing, leaving
                ' ResultDic empty.
                doc = JsonConvert.DeserializeObject(Of List(Of Price))(_responseBody)
            Catch ex As Exception
                Try
                    doc = System.Text.Json.JsonSerializer.Deserialize(Of List(Of Price))(_responseBody)
                Catch ex2 As Exception
                    UtilSymeren.ErrorLog("json parse error: " & ex2.Message & vbCrLf & _responseBody, True)
                End Try

            End Try
            If doc IsNot Nothing Then
                For Each getMatchingProductForIdResults As Price In doc
                    Dim ConmpetitivePricingResult As New GetCompetitivePricingForASINResult(getMatchingProductForIdResults)
                    ' Dictionary.Add throws if two entries share an ASIN or an ASIN is Nothing, so
                    ' the exception leaves this constructor.
                    ResultDic.Add(ConmpetitivePricingResult.ASIN, ConmpetitivePricingResult)
                Next
            End If
        Else
            Dim doc As New XmlDataDocument

            'final result 
            doc.LoadXml(responseBody)
            ' Each GetCompetitivePricingForASINResult element anywhere in the document becomes one
            ' dictionary entry.
            For Each getMatchingProductForIdResults As XmlElement In doc.GetElementsByTagName("GetCompetitivePricingForASINResult")
                Dim ConmpetitivePricingResult As New GetCompetitivePricingForASINResult(getMatchingProductForIdResults)
                ResultDic.Add(ConmpetitivePricingResult.ASIN, ConmpetitivePricingResult)
            Next
        End If
    End Sub
End Class

''' <summary>
''' Flattens one product's pricing data into all its competitive prices and the last seen new and
''' used cart sellers. It also keeps offer counts per condition and the first three sales ranks with
''' their categories.
''' </summary>
Public Class GetCompetitivePricingForASINResult
    Public ASIN As String
    Public status As String
    Public MarketplaceId As String
    Public CompetitivePrices As New List(Of CompetitivePrice)
    Public OfferListingCountAny As Integer
    Public OfferListingCountUsed As Integer
    Public OfferListingCountCollectible As Integer
    Public OfferListingCountNew As Integer
    Public CartNew As OtherSeller
    Public CartUsed As OtherSeller
    Public SalesRank1 As Integer
    Public ProductCategoryId1 As String
    Public SalesRank2 As Integer
    Public ProductCategoryId2 As String
    Public SalesRank3 As Integer
    Public ProductCategoryId3 As String
    Public Sub New(result As Price)
        ASIN = result.ASIN
        status = result.Status
        ' Without a Product, the result holds only ASIN and status.
        If Not IsNothing(result.Product) Then
            If Not IsNothing(result.Product.Identifiers) AndAlso _
               Not IsNothing(result.Product.Identifiers.MarketplaceASIN.MarketplaceId) Then
                MarketplaceId = result.Product.Identifiers.MarketplaceASIN.MarketplaceId
            End If
            If Not IsNothing(result.Product.CompetitivePricing) AndAlso _
               Not IsNothing(result.Product.CompetitivePricing.CompetitivePrices) Then
                For Each Competitive As CompetitivePriceType In result.Product.CompetitivePricing.CompetitivePrices
                    Dim CompetitivePrice As New CompetitivePrice(Competitive)
                    CompetitivePrices.Add(CompetitivePrice)
                    ' Later entries overwrite earlier ones, so CartNew and CartUsed hold the last
                    ' new and the last non-new seller in list order. Any seller not marked new
                    ' lands in CartUsed.
                    If CompetitivePrice.OSeller.isNew Then
                        CartNew = CompetitivePrice.OSeller
                    Else
                        CartUsed = CompetitivePrice.OSeller
                    End If
                Next
            End If
            If Not IsNothing(result.Product.CompetitivePricing) AndAlso _
               Not IsNothing(result.Product.CompetitivePricing.NumberOfOfferListings) Then
            For Each OfferListingCount As OfferListingCountType In result.Product.CompetitivePricing.NumberOfOfferListings
                Dim Condition As String = OfferListingCount.Condition
                ' A count is stored only when it is numeric and only for the conditions Any, Used,
                ' Collectible and New. Other conditions are ignored, and a repeated condition
                ' keeps the last count.
                If IsNumeric(OfferListingCount.Count) Then
                    If Condition = "Any" Then
                        OfferListingCountAny = OfferListingCount.Count
                    ElseIf Condition = "Used" Then
                        OfferListingCountUsed = OfferListingCount.Count
                    ElseIf Condition = "Collectible" Then
                        OfferListingCountCollectible = OfferListingCount.Count
                    ElseIf Condition = "New" Then
                        OfferListingCountNew = OfferListingCount.Count
                    End If
                End If
            Next
            End If

            If Not IsNothing(result.Product.SalesRankings) Then
            ' Only the first three rankings are kept, in list order, and the loop exits after the
            ' third. Rankings (A,120),(B,5) give category A with rank 120 in slot 1 and B with
            ' rank 5 in slot 2, leaving slot 3 empty.
            For i = 1 To result.Product.SalesRankings.Count
                Dim ProductCategoryId As String = ""
                ' Rank starts as the text "0", so a ranking without a value still stores 0. A
                ' missing category id stores an empty string.
                Dim Rank As String = 0
                If result.Product.SalesRankings(i - 1).ProductCategoryId IsNot Nothing Then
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
                    Exit For
                End If
            Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the same data from an XML result element. ASIN and status come from attributes, so
    ''' missing ones become empty strings.
    ''' </summary>
    Public Sub New(result As XmlElement)
        ASIN = result.GetAttribute("ASIN")
        status = result.GetAttribute("status")
        If result.GetElementsByTagName("Product").Count > 0 Then
            Dim Product As XmlElement = result.GetElementsByTagName("Product")(0)
            If Product.GetElementsByTagName("Identifiers").Count > 0 AndAlso _
               CType(Product.GetElementsByTagName("Identifiers")(0), XmlElement).GetElementsByTagName("MarketplaceId").Count > 0 Then
                MarketplaceId = CType(Product.GetElementsByTagName("Identifiers")(0), XmlElement).GetElementsByTagName("MarketplaceId")(0).InnerText
            End If
            ' Only CompetitivePrice elements inside the first CompetitivePrices block are read,
            ' and each feeds CartNew or CartUsed as in the JSON constructor.
            If Product.GetElementsByTagName("CompetitivePrices").Count > 0 Then
                Dim CompetitivePrices As XmlElement = Product.GetElementsByTagName("CompetitivePrices")(0)
                For Each Competitive As XmlElement In CompetitivePrices.GetElementsByTagName("CompetitivePrice")
                    Dim CompetitivePrice As New CompetitivePrice(Competitive)
                    Me.CompetitivePrices.Add(CompetitivePrice)
                    If CompetitivePrice.OSeller.isNew Then
                        Me.CartNew = CompetitivePrice.OSeller
                    Else
                        Me.CartUsed = CompetitivePrice.OSeller
                    End If
                Next
            End If
        End If
        ' OfferListingCount elements are searched throughout the result, not only under Product,
        ' and their text is converted to Integer on assignment.
        For Each OfferListingCount As XmlElement In result.GetElementsByTagName("OfferListingCount")
            Dim Condition As String = OfferListingCount.GetAttribute("condition")
            If IsNumeric(OfferListingCount.InnerText) Then
                If Condition = "Any" Then
                    OfferListingCountAny = OfferListingCount.InnerText
                ElseIf Condition = "Used" Then
                    OfferListingCountUsed = OfferListingCount.InnerText
                ElseIf Condition = "Collectible" Then
                    OfferListingCountCollectible = OfferListingCount.InnerText
                ElseIf Condition = "New" Then
                    OfferListingCountNew = OfferListingCount.InnerText
                End If
            End If
        Next

        ' SalesRank elements are likewise matched at any depth and fill slots 1 to 3 in document
        ' order.
        For i = 1 To result.GetElementsByTagName("SalesRank").Count
            Dim ProductCategoryId As String = ""
            Dim Rank As String = 0
            If CType(result.GetElementsByTagName("SalesRank")(i - 1), XmlElement).GetElementsByTagName("ProductCategoryId").Count > 0 Then
                ProductCategoryId = CType(result.GetElementsByTagName("SalesRank")(i - 1), XmlElement).GetElementsByTagName("ProductCategoryId")(0).InnerText
            End If
            If CType(result.GetElementsByTagName("SalesRank")(i - 1), XmlElement).GetElementsByTagName("Rank").Count > 0 Then
                Rank = CType(result.GetElementsByTagName("SalesRank")(i - 1), XmlElement).GetElementsByTagName("Rank")(0).InnerText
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
                Exit For
            End If
        Next
    End Sub
End Class
''' <summary>
''' GetCompetitivePricingForSKUResponseの結果
''' </summary>
''' <remarks></remarks>
Public Class GetCompetitivePricingForSKUResponse
    ''' <summary>
    ''' Parses in the same way as the ASIN response, but each entry becomes a
    ''' GetCompetitivePricingForSKUResult keyed by its SKU, so a repeated SKU makes Add throw.
    ''' </summary>
    Public responseBody As String
    Public ResultDic As New Dictionary(Of String, GetCompetitivePricingForSKUResult)
    Public result As GetCompetitivePricingForASINResult
    Public Sub New(_responseBody As String)
        responseBody = _responseBody
        If UtilSymeren.SpApiOAuthFlag Then
            Dim doc As List(Of Price)
            Try
                doc = JsonConvert.DeserializeObject(Of List(Of Price))(_responseBody)
            Catch ex As Exception
                Try
                    doc = System.Text.Json.JsonSerializer.Deserialize(Of List(Of Price))(_responseBody)
                Catch ex2 As Exception
                    UtilSymeren.ErrorLog("json parse error: " & ex2.Message & vbCrLf & _responseBody, True)
                End Try
            End Try
            ' A failed parse leaves doc as Nothing and ResultDic empty, as in the ASIN response.
            If doc IsNot Nothing Then
                For Each getMatchingProductForIdResults As Price In doc
                    Dim ConmpetitivePricingResult As New GetCompetitivePricingForSKUResult(getMatchingProductForIdResults)
                    ResultDic.Add(ConmpetitivePricingResult.SKU, ConmpetitivePricingResult)
                Next
            End If

        Else
            Dim doc As New XmlDataDocument

            'final result 
            doc.LoadXml(responseBody)
            ' Each GetCompetitivePricingForSKUResult element in the document becomes one
            ' dictionary entry.
            For Each getMatchingProductForIdResults As XmlElement In doc.GetElementsByTagName("GetCompetitivePricingForSKUResult")
                Dim ConmpetitivePricingResult As New GetCompetitivePricingForSKUResult(getMatchingProductForIdResults)
                ResultDic.Add(ConmpetitivePricingResult.SKU, ConmpetitivePricingResult)
            Next
        End If
    End Sub
End Class

#End Region
End Namespace
