' Holds product and offer data for catalogue items: one class parses itself from a listing object,
' and the rest are plain data holders. Product2's parameterised constructor reads a late-bound
' listing object. It keeps up to three sales ranks ordered largest number first and copies the
' marketplace identifiers. It then reloads the first attribute set as an XmlDocument and reads
' item attributes by their ns2-prefixed tag names into public fields. GetOffersResult pairs an
' ItemIdentifier with a list of OfferDetail entries, and its DeepCopy rebuilds the identifier and
' the list. The remaining classes are property holders whose Nullable members keep a missing value
' apart from zero or False.
Imports System.Xml
Namespace Symeren
''' <summary>
''' Every field is public and written in place. The empty constructor leaves all of them at their
''' defaults, while the other constructor fills ranks, identifiers and item attributes from a
''' listing.
''' </summary>
Public Class Product2

    ''' <summary>
    ''' id, IdType, status, isMulti, isOK and isCheck are not assigned by either constructor, so
    ''' they hold defaults until outside code sets them.
    ''' </summary>
    Public id As String
    Public IdType As String




    Public status As String
    Public isMulti As Boolean
    Public isOK As Boolean
    Public ASIN As String
    Public MarketplaceId As String
    Public Binding As String

    ''' <summary>
    ''' Initialised at declaration so it is non-null after either constructor. The parsing
    ''' constructor appends every Creator element in document order and leaves the list empty when
    ''' there are none.
    ''' </summary>
    Public Creators As New List(Of String)

    Public Label As String

    Public Format As String
    ''' <summary>
    ''' Whole-number amount; the parsing constructor sets 0 when there is no ListPrice element or
    ''' its amount text is not numeric.
    ''' </summary>
    Public ListPrice As Integer
    Public Manufacturer As String
    Public ProductGroup As String
    Public ProductTypeName As String
    ''' <summary>
    ''' When both dates parse, ReleaseDate overwrites PublicationDate because it is read second;
    ''' with neither, the field stays at the Date default.
    ''' </summary>
    Public PublicationDate As Date
    Public Publisher As String
    Public SmallImageURL As String
    Public SmallImageHeight As Integer
    Public SmallImageWidth As Integer

    ''' <summary>
    ''' The package sizes are stored in centimetres, rounded up to one decimal place, and
    ''' PackageWeight in grams, rounded up to a whole number; each is 0 when its element is absent.
    ''' </summary>
    Public PackageHeight As Double
    Public PackageLength As Double
    Public PackageWidth As Double
    Public PackageWeight As Integer


    Public Studio As String
    Public Title As String
    Public isCheck As Boolean

    ''   トップ３のランクとカテゴリー
    ''   同じカテゴリがいくつも入る場合はある！

    Public SalesRank1 As Integer
    ''' <summary>
    ''' Each ProductCategoryIdN is always moved together with SalesRankN, so a category stays with
    ''' its own rank when the constructor reorders the three slots.
    ''' </summary>
    Public ProductCategoryId1 As String

    Public SalesRank2 As Integer
    Public ProductCategoryId2 As String

    Public SalesRank3 As Integer
    Public ProductCategoryId3 As String


    ''' <summary>
    ''' Leaves every field at its default so callers can fill the object themselves; Creators is
    ''' still an empty list.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' OfferListing has no declared type, so it is an Object and every member access below is
    ''' resolved at run time. A missing member raises an exception from this constructor.
    ''' </summary>
    Public Sub New(ByVal OfferListing)

        Dim ii As Integer

        ' With an empty SalesRank collection the loop does not run, leaving every rank at 0 and
        ' every category at Nothing. The Exit For at the third entry caps the slots at three
        ' however many ranks arrive.
        For ii = 0 To OfferListing.SalesRankings.SalesRank.count - 1

            Dim CategoryId As String = ""
            ' Rank is text, so comparing it with the Integer fields below and assigning it to them
            ' converts it to a number at run time.
            Dim Rank As String = 0

            CategoryId = OfferListing.SalesRankings.SalesRank(ii).ProductCategoryId
            Rank = OfferListing.SalesRankings.SalesRank(ii).Rank
            If ii = 0 Then
                ' The first slot is filled only for numeric text. Otherwise SalesRank1 stays 0, so
                ' any positive second rank compares greater and moves into slot 1, pushing the
                ' empty slot down.
                If IsNumeric(Rank) Then
                    ProductCategoryId1 = CategoryId
                    SalesRank1 = Rank
                End If

            ElseIf ii = 1 Then
                ' Keeps the larger number in slot 1. With 300 then 800, 800 > 300 swaps them to
                ' SalesRank1 800 and SalesRank2 300; with 800 then 300, slot 2 simply takes 300.
                If Rank > SalesRank1 Then
                    ProductCategoryId2 = ProductCategoryId1
                    SalesRank2 = SalesRank1
                    ProductCategoryId1 = CategoryId
                    SalesRank1 = Rank
                Else
                    ProductCategoryId2 = CategoryId
                    SalesRank2 = Rank
                End If
            ElseIf ii = 2 Then
                ' The third rank is placed among the first two, so the three slots stay ordered
                ' with the larger number first. Ranks 500, 1200, 3000 end as
                ' SalesRank1 3000, SalesRank2 1200, SalesRank3 500.
                If Rank > SalesRank1 Then
                    ProductCategoryId3 = ProductCategoryId2
                    SalesRank3 = SalesRank2
                    ProductCategoryId2 = ProductCategoryId1
                    SalesRank2 = SalesRank1
                    ProductCategoryId1 = CategoryId
                    SalesRank1 = Rank
                ElseIf Rank > SalesRank2 Then
                    ' The new rank lies between the two existing ones, so only slot 2 moves down
                    ' to slot 3 and slot 1 keeps its value.
                    ProductCategoryId3 = ProductCategoryId2
                    SalesRank3 = SalesRank2
                    ProductCategoryId2 = CategoryId
                    SalesRank2 = Rank
                Else
                    ProductCategoryId3 = CategoryId
                    SalesRank3 = Rank
                End If
                ' Stops after the third entry so later ranks cannot overwrite the three slots.
                Exit For
            End If
        Next

        ' Read straight from the listing's identifiers, independently of the XML parsing below.
        MarketplaceId = OfferListing.Identifiers.MarketplaceASIN.MarketplaceId
        ASIN = OfferListing.Identifiers.MarketplaceASIN.ASIN

        Dim xmlDoc As Xml.XmlDocument
        Dim nodes As Xml.XmlNodeList
        Dim xmlItem As Xml.XmlElement
        ' XmlDataDocument derives from XmlDocument, so it can be held in the XmlDocument variable
        ' and used only through that type.
        xmlDoc = New XmlDataDocument

        ' Only the first attribute set is parsed; its OuterXml is reloaded into a standalone
        ' document. GetElementsByTagName matches the qualified name, so the prefix must be exactly
        ' ns2 for any element below to be found.
        xmlDoc.LoadXml(OfferListing.AttributeSets.Any(0).OuterXml)
        ' Without an ItemAttributes element none of the attribute fields are touched, so Title
        ' stays Nothing rather than the "[-]" placeholder.
        If xmlDoc.GetElementsByTagName("ns2:ItemAttributes").Count > 0 Then

            If xmlDoc.GetElementsByTagName("ns2:Binding").Count > 0 Then
                ' Takes the first match only and trims surrounding whitespace; later duplicates
                ' are ignored, and the single-value reads below follow the same pattern.
                Binding = xmlDoc.GetElementsByTagName("ns2:Binding")(0).InnerText.Trim
            End If

            If xmlDoc.GetElementsByTagName("ns2:Creator").Count > 0 Then
                For Each xmlItem In xmlDoc.GetElementsByTagName("ns2:Creator")
                    Creators.Add(xmlItem.InnerText.Trim)
                Next
            End If

            If xmlDoc.GetElementsByTagName("ns2:ListPrice").Count > 0 Then
                nodes = xmlDoc.GetElementsByTagName("ns2:ListPrice")
                For Each xmlItem In nodes
                    ' The Amount lookup searches the whole document, not the current ListPrice
                    ' node, so every pass assigns the same value: the first Amount element. CInt
                    ' rounds fractions to the nearest even integer, so "12.5" gives 12 and "13.5"
                    ' gives 14.
                    If IsNumeric(xmlDoc.GetElementsByTagName("ns2:Amount")(0).InnerText.Trim) Then
                        ListPrice = CInt(xmlDoc.GetElementsByTagName("ns2:Amount")(0).InnerText.Trim)
                    Else
                        ListPrice = 0
                    End If
                Next
            Else
                ' An absent ListPrice yields 0, the same value a non-numeric amount yields.
                ListPrice = 0
            End If

            If xmlDoc.GetElementsByTagName("ns2:Label").Count > 0 Then
                Label = xmlDoc.GetElementsByTagName("ns2:Label")(0).InnerText.Trim
            End If

            If xmlDoc.GetElementsByTagName("ns2:Format").Count > 0 Then
                Format = xmlDoc.GetElementsByTagName("ns2:Format")(0).InnerText.Trim
            End If


            If xmlDoc.GetElementsByTagName("ns2:Manufacturer").Count > 0 Then
                Manufacturer = xmlDoc.GetElementsByTagName("ns2:Manufacturer")(0).InnerText.Trim
            End If

            If xmlDoc.GetElementsByTagName("ns2:ProductGroup").Count > 0 Then
                ProductGroup = xmlDoc.GetElementsByTagName("ns2:ProductGroup")(0).InnerText.Trim
            End If

            If xmlDoc.GetElementsByTagName("ns2:ProductTypeName").Count > 0 Then
                ProductTypeName = xmlDoc.GetElementsByTagName("ns2:ProductTypeName")(0).InnerText.Trim
            End If
            If xmlDoc.GetElementsByTagName("ns2:PublicationDate").Count > 0 Then
                ' IsDate guards the conversion, so unparsable text leaves PublicationDate
                ' unchanged instead of throwing.
                If IsDate(xmlDoc.GetElementsByTagName("ns2:PublicationDate")(0).InnerText.Trim) Then
                    PublicationDate = CDate(xmlDoc.GetElementsByTagName("ns2:PublicationDate")(0).InnerText.Trim)
                End If
            End If

            ' Runs after the PublicationDate read, so a parsable ReleaseDate replaces it.
            If xmlDoc.GetElementsByTagName("ns2:ReleaseDate").Count > 0 Then
                If IsDate(xmlDoc.GetElementsByTagName("ns2:ReleaseDate")(0).InnerText.Trim) Then
                    PublicationDate = CDate(xmlDoc.GetElementsByTagName("ns2:ReleaseDate")(0).InnerText.Trim)
                End If
            End If


            If xmlDoc.GetElementsByTagName("ns2:Publisher").Count > 0 Then
                Publisher = xmlDoc.GetElementsByTagName("ns2:Publisher")(0).InnerText.Trim
            End If

            If xmlDoc.GetElementsByTagName("ns2:SmallImage").Count > 0 Then
                ' The URL is taken from the first URL element anywhere in the document, not from
                ' inside the SmallImage node.
                SmallImageURL = xmlDoc.GetElementsByTagName("ns2:URL")(0).InnerText.Trim

                nodes = xmlDoc.GetElementsByTagName("ns2:SmallImage")
                For Each xmlItem In nodes
                    ' When several SmallImage nodes exist, the last one's size wins. These
                    ' conversions sit outside the Try below, so a missing or non-numeric Height or
                    ' Width raises out of the constructor.
                    SmallImageHeight = CInt(xmlItem.GetElementsByTagName("ns2:Height")(0).InnerText.Trim)
                    SmallImageWidth = CInt(xmlItem.GetElementsByTagName("ns2:Width")(0).InnerText.Trim)
                Next

            End If

            ' Any exception in the package block is swallowed. Sizes assigned before the failure
            ' keep their new values and the rest keep what they had, so a non-numeric Length
            ' leaves Width and Weight untouched.
            Try
                If xmlDoc.GetElementsByTagName("ns2:PackageDimensions").Count > 0 Then


                    nodes = xmlDoc.GetElementsByTagName("ns2:PackageDimensions")
                    For Each xmlItem In nodes
                        ' Indexing an empty XmlNodeList with (0) returns Nothing rather than
                        ' throwing, which is why each dimension is tested with Is Nothing. The
                        ' lookup is scoped to the current PackageDimensions node.
                        If Not xmlItem.GetElementsByTagName("ns2:Height")(0) Is Nothing Then
                            ' The text is multiplied as a number, treated as inches and converted
                            ' to tenths of a centimetre before rounding up. For 4.13, 4.13 × 25.4
                            ' = 104.902, ceiling gives 105, stored as 10.5 cm.
                            PackageHeight = Math.Ceiling(xmlItem.GetElementsByTagName("ns2:Height")(0).InnerText.Trim * 2.54 * 10) / 10
                        Else
                            PackageHeight = 0
                        End If
                        If Not xmlItem.GetElementsByTagName("ns2:Length")(0) Is Nothing Then
                            PackageLength = Math.Ceiling(xmlItem.GetElementsByTagName("ns2:Length")(0).InnerText.Trim * 2.54 * 10) / 10
                        Else
                            PackageLength = 0
                        End If
                        If Not xmlItem.GetElementsByTagName("ns2:Width")(0) Is Nothing Then
                            PackageWidth = Math.Ceiling(xmlItem.GetElementsByTagName("ns2:Width")(0).InnerText.Trim * 2.54 * 10) / 10
                        Else
                            PackageWidth = 0
                        End If
                        If Not xmlItem.GetElementsByTagName("ns2:Weight")(0) Is Nothing Then
                            ' Treated as pounds and converted to grams, rounded up to a whole
                            ' number: 1.20 × 453.592 = 544.3104, stored as 545.
                            PackageWeight = Math.Ceiling(xmlItem.GetElementsByTagName("ns2:Weight")(0).InnerText.Trim * 453.592)
                        Else
                            PackageWeight = 0
                        End If

                    Next
                End If
            Catch ex As Exception

            End Try

            If xmlDoc.GetElementsByTagName("ns2:Studio").Count > 0 Then
                Studio = xmlDoc.GetElementsByTagName("ns2:Studio")(0).InnerText.Trim
            End If

            If xmlDoc.GetElementsByTagName("ns2:Title").Count > 0 Then
                Title = xmlDoc.GetElementsByTagName("ns2:Title")(0).InnerText.Trim
            Else
                ' A placeholder keeps Title non-null when the attributes carry no title.
                Title = "[-]"
            End If

        End If


    End Sub

End Class


''' <summary>
''' Pairs one item's identifier with its offers; every member is a property over a private field
''' with no validation.
''' </summary>
Public Class GetOffersResult
#Region " Variables "

    Private _ItemCondition As ConditionType
    Private _MarketplaceID As String
    Private _ASIN As String
    Private _SKU As String
    Private _Status As String
    Private _Identifier As ItemIdentifier
    ''' <summary>
    ''' Not initialised, so Offers is Nothing until assigned, and DeepCopy requires it to be set.
    ''' </summary>
    Private _Offers As List(Of OfferDetail)

#End Region

    ''' <summary>
    ''' Builds a new list and a new ItemIdentifier, so adding or removing offers, or editing the
    ''' identifier, on the copy leaves the original alone. The OfferDetail objects themselves are
    ''' shared by reference between both results. Offers and Identifier must both be non-null, or
    ''' the call throws.
    ''' </summary>
    Public Function DeepCopy() As GetOffersResult
        Dim Offers As New List(Of OfferDetail)
        Offers.AddRange(Me.Offers)

        ' Copies exactly the three identifier properties; any value added to ItemIdentifier later
        ' must be added here as well.
        Dim Identifier As New ItemIdentifier With {.ASIN = Me.Identifier.ASIN, .MarketplaceId = Me.Identifier.MarketplaceId, .SellerSKU = Me.Identifier.SellerSKU}

        ' The remaining properties are assigned directly, so the strings are shared, which is
        ' harmless because strings are immutable.
        Return New GetOffersResult With {.ItemCondition = Me.ItemCondition, .MarketplaceID = Me.MarketplaceID, .ASIN = Me.ASIN, .SKU = Me.SKU, .Status = Me.Status, .Identifier = Identifier, .Offers = Offers}
    End Function

#Region " Properties "

    Public Property ItemCondition() As ConditionType
        Get
            Return Me._ItemCondition
        End Get
        Set(ByVal value As ConditionType)
            Me._ItemCondition = value
        End Set
    End Property

    Public Property MarketplaceID() As String
        Get
            Return Me._MarketplaceID
        End Get
        Set(ByVal value As String)
            Me._MarketplaceID = value
        End Set
    End Property

    Public Property ASIN() As String
        Get
            Return Me._ASIN
        End Get
        Set(ByVal value As String)
            Me._ASIN = value
        End Set
    End Property

    Public Property SKU() As String
        Get
            Return Me._SKU
        End Get
        Set(ByVal value As String)
            Me._SKU = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return Me._Status
        End Get
        Set(ByVal value As String)
            Me._Status = value
        End Set
    End Property

    Public Property Identifier() As ItemIdentifier
        Get
            Return Me._Identifier
        End Get
        Set(ByVal value As ItemIdentifier)
            Me._Identifier = value
        End Set
    End Property

    Public Property Offers() As List(Of OfferDetail)
        Get
            Return Me._Offers
        End Get
        Set(ByVal value As List(Of OfferDetail))
            Me._Offers = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Key of an item in one marketplace, identified by ASIN and optionally SellerSKU; DeepCopy
''' rebuilds it member by member.
''' </summary>
Public Class ItemIdentifier
#Region " Variables "

    Private _MarketplaceId As String
    Private _ASIN As String
    Private _SellerSKU As String

#End Region

#Region " Properties "

    Public Property MarketplaceId() As String
        Get
            Return Me._MarketplaceId
        End Get
        Set(ByVal value As String)
            Me._MarketplaceId = value
        End Set
    End Property

    Public Property ASIN() As String
        Get
            Return Me._ASIN
        End Get
        Set(ByVal value As String)
            Me._ASIN = value
        End Set
    End Property

    Public Property SellerSKU() As String
        Get
            Return Me._SellerSKU
        End Get
        Set(ByVal value As String)
            Me._SellerSKU = value
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Aggregate figures for an item's offers; the list properties start as Nothing and must be
''' assigned before use.
''' </summary>
Public Class Summary

#Region " Variables "

    ''' <summary>
    ''' Nullable so that an absent count can be told apart from a real count of zero.
    ''' </summary>
    Private _TotalOfferCount As Nullable(Of Integer)
    Private _NumberOfOffers As List(Of OfferCountType)
    Private _LowestPrices As List(Of LowestPriceType)
    Private _BuyBoxPrices As List(Of BuyBoxPriceType)
    Private _ListPrice As MoneyType
    Private _SuggestedLowerPricePlusShipping As MoneyType
    Private _BuyBoxEligibleOffers As List(Of OfferCountType)
    ''' <summary>
    ''' Nothing means no availability time was supplied.
    ''' </summary>
    Private _OffersAvailableTime As Nullable(Of DateTime)

#End Region

#Region " Properties "

    Public Property TotalOfferCount() As Nullable(Of Integer)
        Get
            Return Me._TotalOfferCount
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Me._TotalOfferCount = value
        End Set
    End Property

    Public Property NumberOfOffers() As List(Of OfferCountType)
        Get
            Return Me._NumberOfOffers
        End Get
        Set(ByVal value As List(Of OfferCountType))
            Me._NumberOfOffers = value
        End Set
    End Property

    Public Property LowestPrices() As List(Of LowestPriceType)
        Get
            Return Me._LowestPrices
        End Get
        Set(ByVal value As List(Of LowestPriceType))
            Me._LowestPrices = value
        End Set
    End Property

    Public Property BuyBoxPrices() As List(Of BuyBoxPriceType)
        Get
            Return Me._BuyBoxPrices
        End Get
        Set(ByVal value As List(Of BuyBoxPriceType))
            Me._BuyBoxPrices = value
        End Set
    End Property

    Public Property ListPrice() As MoneyType
        Get
            Return Me._ListPrice
        End Get
        Set(ByVal value As MoneyType)
            Me._ListPrice = value
        End Set
    End Property

    Public Property SuggestedLowerPricePlusShipping() As MoneyType
        Get
            Return Me._SuggestedLowerPricePlusShipping
        End Get
        Set(ByVal value As MoneyType)
            Me._SuggestedLowerPricePlusShipping = value
        End Set
    End Property

    Public Property BuyBoxEligibleOffers() As List(Of OfferCountType)
        Get
            Return Me._BuyBoxEligibleOffers
        End Get
        Set(ByVal value As List(Of OfferCountType))
            Me._BuyBoxEligibleOffers = value
        End Set
    End Property

    Public Property OffersAvailableTime() As Nullable(Of DateTime)
        Get
            Return Me._OffersAvailableTime
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Me._OffersAvailableTime = value
        End Set
    End Property

#End Region

End Class
''' <summary>
''' One lowest price for a condition and fulfilment channel, kept as separate landed, listing and
''' shipping amounts plus points.
''' </summary>
Public Class LowestPriceType
#Region " Variables "

    Private _Condition As String
    Private _FulfillmentChannel As String
    Private _LandedPrice As MoneyType
    Private _ListingPrice As MoneyType
    Private _Shipping As MoneyType
    Private _Points As Points

#End Region

#Region " Properties "

    Public Property Condition() As String
        Get
            Return Me._Condition
        End Get
        Set(ByVal value As String)
            Me._Condition = value
        End Set
    End Property

    Public Property FulfillmentChannel() As String
        Get
            Return Me._FulfillmentChannel
        End Get
        Set(ByVal value As String)
            Me._FulfillmentChannel = value
        End Set
    End Property

    Public Property LandedPrice() As MoneyType
        Get
            Return Me._LandedPrice
        End Get
        Set(ByVal value As MoneyType)
            Me._LandedPrice = value
        End Set
    End Property

    Public Property ListingPrice() As MoneyType
        Get
            Return Me._ListingPrice
        End Get
        Set(ByVal value As MoneyType)
            Me._ListingPrice = value
        End Set
    End Property

    Public Property Shipping() As MoneyType
        Get
            Return Me._Shipping
        End Get
        Set(ByVal value As MoneyType)
            Me._Shipping = value
        End Set
    End Property

    Public Property Points() As Points
        Get
            Return Me._Points
        End Get
        Set(ByVal value As Points)
            Me._Points = value
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Same price breakdown as LowestPriceType but with no fulfilment channel.
''' </summary>
Public Class BuyBoxPriceType
#Region " Variables "

    Private _Condition As String
    Private _LandedPrice As MoneyType
    Private _ListingPrice As MoneyType
    Private _Shipping As MoneyType
    Private _Points As Points

#End Region

#Region " Properties "

    Public Property Condition() As String
        Get
            Return Me._Condition
        End Get
        Set(ByVal value As String)
            Me._Condition = value
        End Set
    End Property

    Public Property LandedPrice() As MoneyType
        Get
            Return Me._LandedPrice
        End Get
        Set(ByVal value As MoneyType)
            Me._LandedPrice = value
        End Set
    End Property

    Public Property ListingPrice() As MoneyType
        Get
            Return Me._ListingPrice
        End Get
        Set(ByVal value As MoneyType)
            Me._ListingPrice = value
        End Set
    End Property

    Public Property Shipping() As MoneyType
        Get
            Return Me._Shipping
        End Get
        Set(ByVal value As MoneyType)
            Me._Shipping = value
        End Set
    End Property

    Public Property Points() As Points
        Get
            Return Me._Points
        End Get
        Set(ByVal value As Points)
            Me._Points = value
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Offer count for one condition; OfferCount is Nullable so a missing count differs from zero.
''' </summary>
Public Class OfferCountType
#Region " Variables "

    Private _Condition As String
    Private _OfferCount As Nullable(Of Integer)

#End Region

#Region " Properties "

    Public Property Condition() As String
        Get
            Return Me._Condition
        End Get
        Set(ByVal value As String)
            Me._Condition = value
        End Set
    End Property

    Public Property OfferCount() As Nullable(Of Integer)
        Get
            Return Me._OfferCount
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Me._OfferCount = value
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Element type of GetOffersResult.Offers; instances are shared between a result and its DeepCopy,
''' so changing one here changes both.
''' </summary>
Public Class OfferDetail
#Region " Variables "

    ''' <summary>
    ''' These three flags are Nullable Booleans, giving a third state, Nothing, for a flag that was
    ''' not reported.
    ''' </summary>
    Private _MyOffer As Nullable(Of Boolean)
    Private _SubCondition As String
    Private _SellerId As String
    Private _SellerFeedbackRating As SellerFeedbackType
    Private _ShippingTime As DetailedShippingTimeType
    Private _ListingPrice As MoneyType
    Private _Points As Points
    Private _Shipping As MoneyType
    Private _IsFulfilledByAmazon As Nullable(Of Boolean)
    Private _IsBuyBoxWinner As Nullable(Of Boolean)



#End Region

#Region " Properties "

    Public Property MyOffer() As Nullable(Of Boolean)
        Get
            Return Me._MyOffer
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            Me._MyOffer = value
        End Set
    End Property

    Public Property SubCondition() As String
        Get
            Return Me._SubCondition
        End Get
        Set(ByVal value As String)
            Me._SubCondition = value
        End Set
    End Property

    Public Property SellerId() As String
        Get
            Return Me._SellerId
        End Get
        Set(ByVal value As String)
            Me._SellerId = value
        End Set
    End Property

    Public Property SellerFeedbackRating() As SellerFeedbackType
        Get
            Return Me._SellerFeedbackRating
        End Get
        Set(ByVal value As SellerFeedbackType)
            Me._SellerFeedbackRating = value
        End Set
    End Property

    Public Property ShippingTime() As DetailedShippingTimeType
        Get
            Return Me._ShippingTime
        End Get
        Set(ByVal value As DetailedShippingTimeType)
            Me._ShippingTime = value
        End Set
    End Property

    Public Property ListingPrice() As MoneyType
        Get
            Return Me._ListingPrice
        End Get
        Set(ByVal value As MoneyType)
            Me._ListingPrice = value
        End Set
    End Property

    Public Property Points() As Points
        Get
            Return Me._Points
        End Get
        Set(ByVal value As Points)
            Me._Points = value
        End Set
    End Property

    Public Property Shipping() As MoneyType
        Get
            Return Me._Shipping
        End Get
        Set(ByVal value As MoneyType)
            Me._Shipping = value
        End Set
    End Property

    Public Property IsFulfilledByAmazon() As Nullable(Of Boolean)
        Get
            Return Me._IsFulfilledByAmazon
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            Me._IsFulfilledByAmazon = value
        End Set
    End Property

    Public Property IsBuyBoxWinner() As Nullable(Of Boolean)
        Get
            Return Me._IsBuyBoxWinner
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            Me._IsBuyBoxWinner = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Seller rating figures; both values are Nullable so an unrated seller is not confused with a zero
''' rating or zero feedback count.
''' </summary>
Public Class SellerFeedbackType
#Region " Variables "

    Private _SellerPositiveFeedbackRating As Nullable(Of Double)
    Private _FeedbackCount As Nullable(Of Long)

#End Region

#Region " Properties "

    Public Property SellerPositiveFeedbackRating() As Nullable(Of Double)
        Get
            Return Me._SellerPositiveFeedbackRating
        End Get
        Set(ByVal value As Nullable(Of Double))
            Me._SellerPositiveFeedbackRating = value
        End Set
    End Property

    Public Property FeedbackCount() As Nullable(Of Long)
        Get
            Return Me._FeedbackCount
        End Get
        Set(ByVal value As Nullable(Of Long))
            Me._FeedbackCount = value
        End Set
    End Property

#End Region

End Class

End Namespace
