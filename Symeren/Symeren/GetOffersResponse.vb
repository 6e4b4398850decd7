Imports System.Web
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Collections.Generic

Namespace Symeren
''' <summary>
''' Payload and Errors can each be Nothing. A missing list stays Nothing, not empty, so check both
''' before use.
''' </summary>
Public Class GetOffersResponse
    ''' <summary>
    ''' Gets or sets the payload.
    ''' </summary>
    Public Property Payload As GetOffersResult

    ''' <summary>
    ''' Gets or sets the errors.
    ''' </summary>
    Public Property Errors As List(Of ErrorItem)
End Class

Public Class ErrorItem
    ''' <summary>
    ''' Gets or sets the error code.
    ''' </summary>
    Public Property Code As String

    ''' <summary>
    ''' Gets or sets the error message.
    ''' </summary>
    Public Property Message As String

    ''' <summary>
    ''' Gets or sets the error details.
    ''' </summary>
    Public Property Details As String
End Class

''' <summary>
''' Status is a plain String, not an enum, so a status value not listed here still deserializes.
''' </summary>
Public Class Price
    ''' <summary>
    ''' Gets or sets the Price status - Valid, Invalid, ClosedProduct.
    ''' </summary>
    Public Property Status As String


    Public Property SellerSKU As String


    Public Property ASIN As String


    ''' <summary>
    ''' Nothing when the response has no product object; check it before reading nested members.
    ''' </summary>
    Public Property Product As SpApiProduct
End Class

''' <summary>
''' AttributeSets and Relationships are typed as Object. With Newtonsoft.Json, their elements come
''' back as JSON token objects, not typed models, so callers must read them by key.
''' </summary>
Public Class SpApiProduct
    ''' <summary>
    ''' Gets or sets the identifiers.
    ''' </summary>
    Public Property Identifiers As IdentifierType

    ''' <summary>
    ''' Gets or sets the attribute sets.
    ''' </summary>
    Public Property AttributeSets As List(Of Object)

    ''' <summary>
    ''' Gets or sets the relationships.
    ''' </summary>
    Public Property Relationships As List(Of Object)

    ''' <summary>
    ''' Gets or sets the competitive pricing.
    ''' </summary>
    Public Property CompetitivePricing As CompetitivePricingType

    ''' <summary>
    ''' Gets or sets the sales rankings.
    ''' </summary>
    Public Property SalesRankings As List(Of SalesRankType)

    ''' <summary>
    ''' Gets or sets the offers.
    ''' </summary>
    Public Property Offers As List(Of OfferType)
End Class

Public Class IdentifierType
    ''' <summary>
    ''' Gets or sets the marketplace ASINIdentifier.
    ''' </summary>
    Public Property MarketplaceASIN As ASINIdentifier

    ''' <summary>
    ''' Gets or sets the SellerSKUIdentifier.
    ''' </summary>
    Public Property SKUIdentifier As SellerSKUIdentifier
End Class

Public Class ASINIdentifier
    ''' <summary>
    ''' Gets or sets the marketplace id.
    ''' </summary>
    Public Property MarketplaceId As String

    ''' <summary>
    ''' Gets or sets the ASIN value.
    ''' </summary>
    Public Property ASIN As String
End Class

Public Class SellerSKUIdentifier
    ''' <summary>
    ''' Gets or sets the marketplace id.
    ''' </summary>
    Public Property MarketplaceId As String

    ''' <summary>
    ''' Gets or sets the seller id.
    ''' </summary>
    Public Property SellerId As String

    ''' <summary>
    ''' Gets or sets the seller sku.
    ''' </summary>
    Public Property SellerSKU As String
End Class

Public Class CompetitivePricingType
    ''' <summary>
    ''' Gets or sets the competitive prices.
    ''' </summary>
    Public Property CompetitivePrices As List(Of CompetitivePriceType)

    ''' <summary>
    ''' Gets or sets the number of offer listings.
    ''' </summary>
    Public Property NumberOfOfferListings As List(Of OfferListingCountType)

    ''' <summary>
    ''' Gets or sets the trade in value.
    ''' </summary>
    Public Property TradeInValue As MoneyType
End Class

''' <summary>
''' Nothing for BelongsToRequester means the flag was not sent, which is not the same as False.
''' </summary>
Public Class CompetitivePriceType
    ''' <summary>
    ''' Gets or sets the competitive price id.
    ''' </summary>
    Public Property CompetitivePriceId As String

    ''' <summary>
    ''' Gets or sets the Price instance.
    ''' </summary>
    Public Property Price As PriceType

    ''' <summary>
    ''' Gets or sets the Listing condition - New, Used, Refurbished etc.
    ''' </summary>
    Public Property Condition As String

    ''' <summary>
    ''' Gets or sets the Listing subcondition - Mint, Good, Very Good etc.
    ''' </summary>
    Public Property Subcondition As String

    ''' <summary>
    ''' Gets or sets the belongs to requester status.
    ''' </summary>
    Public Property BelongsToRequester As Boolean?
End Class

''' <summary>
''' Each amount is a separate MoneyType, and nothing here ties them together. Any total has to be
''' worked out by the caller, and each part may be Nothing.
''' </summary>
Public Class PriceType
    ''' <summary>
    ''' Gets or sets the LandedPrice.
    ''' </summary>
    Public Property LandedPrice As MoneyType

    ''' <summary>
    ''' Gets or sets the ListingPrice.
    ''' </summary>
    Public Property ListingPrice As MoneyType

    ''' <summary>
    ''' Gets or sets the Shipping instance.
    ''' </summary>
    Public Property Shipping As MoneyType

    ''' <summary>
    ''' Gets or sets the Points instance.
    ''' </summary>
    Public Property Points As Points
End Class

Public Class Points
    ''' <summary>
    ''' Gets or sets the points number.
    ''' </summary>
    Public Property PointsNumber As Integer?

    ''' <summary>
    ''' Gets or sets the points monetary value instance.
    ''' </summary>
    Public Property PointsMonetaryValue As MoneyType
End Class

''' <summary>
''' There is one entry per condition. Count is Nothing when absent, not zero.
''' </summary>
Public Class OfferListingCountType
    ''' <summary>
    ''' Gets or sets the offer listing count.
    ''' </summary>
    Public Property Count As Integer?

    ''' <summary>
    ''' Gets or sets the offer listing condition.
    ''' </summary>
    Public Property Condition As String
End Class

''' <summary>
''' Amount is Decimal, so an amount such as 1980.50 keeps its exact digits. Nothing means no amount
''' was sent, which differs from zero. CurrencyCode is never checked, so amounts must not be summed
''' across currencies.
''' </summary>
Public Class MoneyType
    ''' <summary>
    ''' Gets or sets the currency code.
    ''' </summary>
    Public Property CurrencyCode As String

    ''' <summary>
    ''' Gets or sets the amount.
    ''' </summary>
    Public Property Amount As Decimal?
End Class

''' <summary>
''' Rank is a nullable Integer. A rank outside the Integer range makes deserialization fail.
''' </summary>
Public Class SalesRankType
    ''' <summary>
    ''' Gets or sets the ProductCategoryId.
    ''' </summary>
    Public Property ProductCategoryId As String

    ''' <summary>
    ''' Gets or sets the sales rank.
    ''' </summary>
    Public Property Rank As Integer?
End Class

''' <summary>
''' FulfillmentChannel and the condition fields are free strings, so compare them as text.
''' </summary>
Public Class OfferType
    ''' <summary>
    ''' Gets or sets the buying price.
    ''' </summary>
    Public Property BuyingPrice As PriceType

    ''' <summary>
    ''' Gets or sets the regular price.
    ''' </summary>
    Public Property RegularPrice As MoneyType

    ''' <summary>
    ''' Gets or sets the fulfillment channel - Amazon or Merchant.
    ''' </summary>
    Public Property FulfillmentChannel As String

    ''' <summary>
    ''' The Item Condition is used to describe the condition of a given product, 
    ''' such as New or Used. The following Item Conditions may be found on Amazon: 
    ''' New, Used, Collectible, Refurbished and Club.
    ''' </summary>
    Public Property ItemCondition As String

    ''' <summary>
    ''' Gets or sets the item subcondition.
    ''' </summary>
    Public Property ItemSubCondition As String

    ''' <summary>
    ''' Gets or sets the seller SKU.
    ''' </summary>
    Public Property SellerSKU As String
End Class

End Namespace
