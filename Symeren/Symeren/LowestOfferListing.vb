' Turns one competing offer into a flat record of condition, fulfillment channel, prices, feedback
' and shipping time, then into an OtherSeller summary with derived flags. There are two
' constructors. One reads a typed OfferDetail object. The other walks an XmlElement by tag name.
' Both fill the public fields first and then decide isPriceOK from the per-price flags. Both
' finish by copying values into a new OSeller and passing the condition strings and three OSeller
' members to getCondition. Prices are held as Integers and clamped to 999999999 when the source is
' too large.
Imports System.Xml
Imports MwsService
Imports MarketplaceWebService
Namespace Symeren
Public Class LowestOfferListing

    ''' <summary>
    ''' Summary object created near the end of each constructor; nothing earlier in either
    ''' constructor reads it.
    ''' </summary>
    Public OSeller As OtherSeller
    Public ItemCondition As String
    Public ItemSubcondition As String
    Public FulfillmentChannel As String
    Public ShipsDomestically As Boolean
    Public ShippingTime As String
    Public SellerPositiveFeedbackRating As String

    Public NumberOfOfferListingsConsidered As Integer
    Public SellerFeedbackCount As String
    ''' <summary>
    ''' Integer fields, so a decimal or text amount assigned here is converted by VB and any
    ''' fractional part is rounded away.
    ''' </summary>
    Public LandedPrice As Integer
    Public ListingPrice As Integer
    Public Shipping As Integer

    Public MultipleOffersAtLowestPrice As Boolean

    ''' <summary>
    ''' Combined flag, set True when all three per-price flags are True, or when the offer is
    ''' fulfilled by "Amazon" even though a price part is missing.
    ''' </summary>
    Public isPriceOK As Boolean
    Public isLandedPriceOK As Boolean
    Public isListingPriceOK As Boolean
    Public isShipping As Boolean

    Public AmazonAsin As String
    ''' <summary>
    ''' Stays 0 when the source carries no points, so later checks like AmazonPoint &gt; 0 treat a
    ''' missing value as no points.
    ''' </summary>
    Public AmazonPoint As Integer = 0

    ''' <summary>
    ''' Filled only by the OfferDetail constructor; the XML constructor writes its parsed hours
    ''' straight into OSeller instead.
    ''' </summary>
    Public ShippingTimeMaximumHours As String
    Public ShippingTimeMinimumHours As String

    ''' <summary>
    ''' Numeric rating, set only by the OfferDetail constructor; the XML constructor keeps the
    ''' rating as banded text.
    ''' </summary>
    Public SellerPositiveFeedbackRatingInt As Integer

    Public sellID As String
    Public MyOffer As Boolean
    ''' <summary>
    ''' Builds the record from a typed offer; the condition comes from the caller because it is not
    ''' read from the offer itself.
    ''' </summary>
    Public Sub New(ByVal offer As OfferDetail, ByVal itemConditionIn As String)
        Me.ItemCondition = itemConditionIn
        Me.sellID = offer.SellerId
        If offer IsNot Nothing And offer.MyOffer IsNot Nothing Then
            Me.MyOffer = offer.MyOffer
        Else
            Me.MyOffer = False
        End If

        If Not IsNothing(offer.SubCondition) Then
            ' Underscores are stripped before getCondition sees the value, so a subcondition like
            ' "a_b" is passed on as "ab".
            If offer.SubCondition.Contains("_") Then
                ItemSubcondition = Replace(offer.SubCondition, "_", "")
            Else
                ItemSubcondition = offer.SubCondition
            End If
        End If

        ' Left Nothing when the offer does not say, so every later comparison with "Amazon" is
        ' then False.
        If Not IsNothing(offer.IsFulfilledByAmazon) Then
            If offer.IsFulfilledByAmazon Then
                FulfillmentChannel = "Amazon"
            Else
                FulfillmentChannel = "Merchant"
            End If
        End If

        If Not IsNothing(offer.ShippingTime) Then
            If Not IsNothing(offer.ShippingTime.MaximumHours) Then
                ShippingTimeMaximumHours = offer.ShippingTime.MaximumHours
            End If

            If Not IsNothing(offer.ShippingTime.MinimumHours) Then
                ShippingTimeMinimumHours = offer.ShippingTime.MinimumHours
            End If

        End If


        If Not IsNothing(offer.SellerFeedbackRating) Then
            If Not IsNothing(offer.SellerFeedbackRating.SellerPositiveFeedbackRating) Then
                SellerPositiveFeedbackRatingInt = CInt(offer.SellerFeedbackRating.SellerPositiveFeedbackRating)
            End If
            If Not IsNothing(offer.SellerFeedbackRating.FeedbackCount) Then
                SellerFeedbackCount = offer.SellerFeedbackRating.FeedbackCount
            End If
        End If

        If Not IsNothing(offer.ListingPrice) Then
            If Not IsNothing(offer.ListingPrice.Amount) Then
                ' Amounts of 1,000,000,000 or more are clamped so the Integer sums below stay in
                ' range: 999999999 + 999999999 = 1999999998, under Integer.MaxValue.
                If offer.ListingPrice.Amount >= 1000000000 Then  'price too Large
                    ListingPrice = 999999999
                    isListingPriceOK = True
                Else
                    ListingPrice = offer.ListingPrice.Amount
                    isListingPriceOK = True
                End If
            End If
        Else
            ' When ListingPrice exists but its Amount is Nothing, neither branch runs and the flag
            ' keeps its default False.
            isListingPriceOK = False
        End If

        If Not IsNothing(offer.Shipping) Then
            If Not IsNothing(offer.Shipping.Amount) Then
                If offer.Shipping.Amount >= 1000000000 Then   'price too Large
                    Shipping = 999999999
                    isShipping = True
                Else
                    Shipping = offer.Shipping.Amount
                    isShipping = True
                End If
            End If
        Else
            isShipping = False
        End If

        ' Landed price is always derived here and its flag forced True, so in this constructor
        ' isPriceOK depends only on the listing and shipping flags.
        LandedPrice = ListingPrice + Shipping
        isLandedPriceOK = True

        If Not IsNothing(offer.Points) AndAlso Not IsNothing(offer.Points.PointsNumber) Then
            AmazonPoint = offer.Points.PointsNumber
        End If

        ' A fulfilled-by-"Amazon" offer still counts as priced when a part is missing, with
        ' shipping forced to 0. For example, listing 1500 and no shipping gives Shipping 0,
        ' isPriceOK True and Totalprice 1500.
        If isLandedPriceOK And isListingPriceOK And isShipping Then
            isPriceOK = True
        ElseIf (Me.FulfillmentChannel = "Amazon") Then
            Shipping = 0
            isPriceOK = True
        Else
            isPriceOK = False
        End If

        OSeller = New OtherSeller
        OSeller.Price = ListingPrice
        OSeller.Feedback = SellerFeedbackCount
        OSeller.sellID = offer.SellerId

        OSeller.SellerPositiveFeedbackRating = SellerPositiveFeedbackRatingInt 'to tinyint

        ' SellerFeedbackCount is text compared numerically through late binding, so "8" marks a
        ' beginner; the one hard-coded seller ID is never marked.
        If SellerFeedbackCount < 10 And SellerFeedbackCount IsNot Nothing AndAlso sellID <> "AN1VRQENFRJN5" Then
            OSeller.Begginer = True
        Else
            OSeller.Begginer = False
        End If

        ' A count of 300000 or more marks the seller as a big shop.
        If SellerFeedbackCount >= 300000 Then
            OSeller.BigShop = True
        Else
            OSeller.BigShop = False
        End If

        If Me.FulfillmentChannel = "Amazon" Then
            OSeller.IsFBA = True
        Else
            OSeller.IsFBA = False
        End If

        ' Only ever set to True here; a non-winner keeps whatever default OtherSeller gives
        ' isCart.
        If offer.IsBuyBoxWinner Then
            OSeller.isCart = True
        End If
        OSeller.IsEligibleForSuperSaverShipping = True

        OSeller.Totalprice = ListingPrice + Shipping
        OSeller.ShippingPrice = Shipping
        OSeller.AmazonPoint = AmazonPoint
        OSeller.isPriceOK = isPriceOK
        OSeller.isMultipleOffersAtLowestPrice = MultipleOffersAtLowestPrice

        ' First way to mark an isAmazon offer: a new item from the hard-coded seller ID.
        If ItemCondition = "New" AndAlso sellID = "AN1VRQENFRJN5" Then
            OSeller.isAmazon = True

        End If
        ' Fallback for offers with no seller ID. It needs a new item that is not our own,
        ' fulfilled by "Amazon", a feedback count of exactly "0" and positive points. The string
        ' rating field is never set in this constructor, so that clause always holds here.
        If OSeller.isAmazon = False And sellID Is Nothing And "New".Equals(ItemCondition) And Not MyOffer And "Amazon".Equals(FulfillmentChannel) And SellerPositiveFeedbackRating Is Nothing And "0".Equals(SellerFeedbackCount) And AmazonPoint > 0 Then
            OSeller.isAmazon = True
        End If
        OSeller.MaximumHours = ShippingTimeMaximumHours
        OSeller.MinimumHours = ShippingTimeMinimumHours

        ' The same call ends both constructors, so condition mapping stays identical whichever
        ' source built the record.
        getCondition(ItemCondition, ItemSubcondition, OSeller.ConditionAmazon, OSeller.ConditionSymeren, OSeller.UorC)

    End Sub

    ''' <summary>
    ''' Builds the record from an XML offer listing. GetElementsByTagName searches all descendants,
    ''' so each value comes from the first matching element anywhere below OfferListing. A missing
    ''' element leaves the field at its default.
    ''' </summary>
    Public Sub New(ByVal OfferListing As XmlElement)

        AmazonPoint = 0

        If OfferListing.GetElementsByTagName("ItemCondition").Count > 0 Then
            ItemCondition = OfferListing.GetElementsByTagName("ItemCondition")(0).InnerText


        End If

        If OfferListing.GetElementsByTagName("ItemSubcondition").Count > 0 Then
            ItemSubcondition = OfferListing.GetElementsByTagName("ItemSubcondition")(0).InnerText

        End If

        If OfferListing.GetElementsByTagName("FulfillmentChannel").Count > 0 Then
            FulfillmentChannel = OfferListing.GetElementsByTagName("FulfillmentChannel")(0).InnerText

        End If

        If OfferListing.GetElementsByTagName("ShipsDomestically").Count > 0 Then
            ' Only the exact text "True" counts; any other casing or value gives False.
            ShipsDomestically = IIf(OfferListing.GetElementsByTagName("ShipsDomestically")(0).InnerText = "True", True, False)
        End If


        ' Keeps only the text of the Max child, such as "2-3 days"; it is parsed into hours near
        ' the end of this constructor.
        If OfferListing.GetElementsByTagName("ShippingTime").Count > 0 AndAlso CType(OfferListing.GetElementsByTagName("ShippingTime")(0), XmlElement).GetElementsByTagName("Max").Count > 0 Then
            ShippingTime = CType(OfferListing.GetElementsByTagName("ShippingTime")(0), XmlElement).GetElementsByTagName("Max")(0).InnerText

        End If

        If OfferListing.GetElementsByTagName("SellerPositiveFeedbackRating").Count > 0 Then
            SellerPositiveFeedbackRating = OfferListing.GetElementsByTagName("SellerPositiveFeedbackRating")(0).InnerText

        End If

        If OfferListing.GetElementsByTagName("NumberOfOfferListingsConsidered").Count > 0 Then
            ' Text is converted to Integer on assignment, so non-numeric text here raises a
            ' conversion error.
            NumberOfOfferListingsConsidered = OfferListing.GetElementsByTagName("NumberOfOfferListingsConsidered")(0).InnerText

        End If

        If OfferListing.GetElementsByTagName("SellerFeedbackCount").Count > 0 Then
            SellerFeedbackCount = OfferListing.GetElementsByTagName("SellerFeedbackCount")(0).InnerText

        End If

        ' Without a Price element none of the three price flags is set, so each stays False and
        ' isPriceOK hinges on the fulfillment channel.
        If OfferListing.GetElementsByTagName("Price").Count > 0 Then

            If CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice").Count > 0 Then

                If CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice")(0), XmlElement).GetElementsByTagName("Amount").Count > 0 Then
                    ' Size is judged by text length, not value: an amount like "1234567890.00" (13
                    ' characters) is clamped to 999999999.
                    If CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText.Length > 12 Then

                        ListingPrice = 999999999
                        isListingPriceOK = True

                    Else
                        ListingPrice = CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("ListingPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText
                        isListingPriceOK = True

                    End If
                End If
            Else
                isListingPriceOK = False
            End If

            If CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping").Count > 0 Then

                If CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping")(0), XmlElement).GetElementsByTagName("Amount").Count > 0 Then
                    If CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText.Length > 12 Then

                        Shipping = 999999999
                        isShipping = True
                    Else
                        Shipping = CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("Shipping")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText
                        isShipping = True
                    End If
                End If
            Else
                isShipping = False
            End If

            If CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice").Count > 0 Then

                If CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice")(0), XmlElement).GetElementsByTagName("Amount").Count > 0 Then
                    ' An overlong landed amount is recomputed from the already parsed listing and
                    ' shipping values rather than clamped.
                    If CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText.Length > 12 Then
                        LandedPrice = ListingPrice + Shipping
                        isLandedPriceOK = True

                    Else
                        LandedPrice = CType(CType(OfferListing.GetElementsByTagName("Price")(0), XmlElement).GetElementsByTagName("LandedPrice")(0), XmlElement).GetElementsByTagName("Amount")(0).InnerText
                        isLandedPriceOK = True

                    End If
                End If
            Else
                isLandedPriceOK = False
            End If

            ' Points are read only when a Price element exists; otherwise AmazonPoint keeps the 0
            ' set at the start of this constructor.
            Dim Points1 = OfferListing.GetElementsByTagName("PointsNumber")
            If Points1.Count > 0 Then
                AmazonPoint = Points1(0).InnerText
            End If
        End If

        ' Same pricing rule as the OfferDetail constructor, except that here a missing LandedPrice
        ' can also make the flags fail.
        If isLandedPriceOK And isListingPriceOK And isShipping Then
            isPriceOK = True
        ElseIf (Me.FulfillmentChannel = "Amazon") Then
            Shipping = 0
            isPriceOK = True
        Else
            isPriceOK = False

        End If

        If OfferListing.GetElementsByTagName("MultipleOffersAtLowestPrice").Count > 0 Then
            ' Compared in lower case, so "True" and "true" both count.
            MultipleOffersAtLowestPrice = IIf(OfferListing.GetElementsByTagName("MultipleOffersAtLowestPrice")(0).InnerText.ToLower = "true", True, False)

        End If


        OSeller = New OtherSeller
        OSeller.Price = ListingPrice

        OSeller.Feedback = SellerFeedbackCount

        ' Each rating band maps to its lower bound, for example "90-94%" becomes 90. "Less than
        ' 70%" becomes 69. "Just launched", missing text and any unrecognised text all become 100.
        If SellerPositiveFeedbackRating = "Just launched" Then
            OSeller.SellerPositiveFeedbackRating = 100
        ElseIf SellerPositiveFeedbackRating = "Less than 70%" Then
            OSeller.SellerPositiveFeedbackRating = 69
        ElseIf SellerPositiveFeedbackRating = "70-79%" Then
            OSeller.SellerPositiveFeedbackRating = 70
        ElseIf SellerPositiveFeedbackRating = "80-89%" Then
            OSeller.SellerPositiveFeedbackRating = 80
        ElseIf SellerPositiveFeedbackRating = "90-94%" Then
            OSeller.SellerPositiveFeedbackRating = 90
        ElseIf SellerPositiveFeedbackRating = "95-97%" Then
            OSeller.SellerPositiveFeedbackRating = 95
        ElseIf SellerPositiveFeedbackRating = "98-100%" Then
            OSeller.SellerPositiveFeedbackRating = 98
        Else
            OSeller.SellerPositiveFeedbackRating = 100
        End If

        ' Unlike the OfferDetail constructor, no seller is excluded here; the text count is
        ' compared numerically, so "8" sets Begginer.
        If SellerFeedbackCount < 10 Then
            OSeller.Begginer = True
        Else
            OSeller.Begginer = False
        End If

        If SellerFeedbackCount >= 300000 Then
            OSeller.BigShop = True
        Else
            OSeller.BigShop = False
        End If


        If Me.FulfillmentChannel = "Amazon" Then
            OSeller.IsFBA = True
        Else
            OSeller.IsFBA = False
        End If

        OSeller.IsEligibleForSuperSaverShipping = True




        OSeller.Totalprice = ListingPrice + Shipping

        OSeller.ShippingPrice = Shipping

        OSeller.AmazonPoint = AmazonPoint

        OSeller.isPriceOK = isPriceOK

        OSeller.isMultipleOffersAtLowestPrice = MultipleOffersAtLowestPrice


        ' With no seller ID available, an isAmazon offer is inferred from a new item fulfilled by
        ' "Amazon", more than 100000 ratings and the top rating band.
        If ItemCondition = "New" AndAlso FulfillmentChannel = "Amazon" AndAlso SellerFeedbackCount > 100000 AndAlso SellerPositiveFeedbackRating = "98-100%" Then
            OSeller.isAmazon = True

        End If

        ' Day ranges become hours. "2-3 days" splits on the space to "2-3", then on "-", giving a
        ' minimum of 2 × 24 = 48 and a maximum of 3 × 24 = 72. "14 or more days" sets both to 14 ×
        ' 24 = 336.
        If Not ShippingTime Is Nothing Then
            If ShippingTime.Contains("-") AndAlso ShippingTime.Contains(" days") Then
                If IsNumeric(ShippingTime.Split(" ")(0).Split("-")(1)) Then
                    OSeller.MaximumHours = (ShippingTime.Split(" ")(0).Split("-")(1)) * 24

                End If
                If IsNumeric(ShippingTime.Split(" ")(0).Split("-")(0)) Then
                    OSeller.MinimumHours = (ShippingTime.Split(" ")(0).Split("-")(0)) * 24

                End If


            Else
                If ShippingTime.Contains(" or more days") Then
                    If IsNumeric(ShippingTime.Split(" ")(0).Trim) Then

                        OSeller.MaximumHours = (ShippingTime.Split(" ")(0).Trim) * 24
                        OSeller.MinimumHours = (ShippingTime.Split(" ")(0).Trim) * 24


                    End If
                End If


            End If

        End If

        ' getCondition runs last so it sees the final ItemCondition and ItemSubcondition read from
        ' the XML.
        getCondition(ItemCondition, ItemSubcondition, OSeller.ConditionAmazon, OSeller.ConditionSymeren, OSeller.UorC)


    End Sub
End Class
End Namespace
