' Plain data classes that hold catalog item details and have no behavior of their own. Item is the
' root, and most of its lists group data by marketplace, with each entry tagged by a MarketplaceId
' string that callers match on to pick one marketplace's data. Value-type properties are declared
' Nullable, so a missing field stays Nothing instead of reading as zero or False.
Namespace Symeren
Public Class DetailedShippingTimeType
    ''' <summary>
    ''' Both hour bounds are nullable, so either can be missing on its own and code that combines
    ''' them must check each one.
    ''' </summary>
    Public Property MinimumHours As Long?
    Public Property MaximumHours As Long?
    Public Property AvailableDate As Date?
End Class

Public Class QuantityDiscountPriceType
    ''' <summary>
    ''' A price with no tier reads as Nothing here, not as tier zero.
    ''' </summary>
    Public Property QuantityTier As Integer?
    Public Property ListingPrice As MoneyType
End Class

Public Class PrimeInformationType
    Public Property IsPrime As Boolean?
    Public Property IsNationalPrime As Boolean?
End Class

Public Class Item
    Public Property SalesRanks As List(Of ItemSalesRanksByMarketplace)
    Public Property Relationships As List(Of ItemRelationshipsByMarketplace)
    Public Property ProductTypes As List(Of ItemProductTypeByMarketplace)
    Public Property Images As List(Of ItemImagesByMarketplace)
    Public Property Identifiers As List(Of ItemIdentifiersByMarketplace)
    Public Property Dimensions As List(Of ItemDimensionsByMarketplace)
    ''' <summary>
    ''' Attributes have no fixed shape: each key maps to an Object whose runtime type the consumer
    ''' must check or cast before use.
    ''' </summary>
    Public Property Attributes() As Dictionary(Of String, Object)
    Public Property Asin As String
    Public Property Summaries As List(Of ItemSummaryByMarketplace)
    Public Property VendorDetails As List(Of ItemVendorDetailsByMarketplace)
End Class

Public Class ItemSalesRanksByMarketplace
    Public Property MarketplaceId As String
    Public Property ClassificationRanks As List(Of ItemClassificationSalesRank)
    Public Property DisplayGroupRanks As List(Of ItemDisplayGroupSalesRank)
End Class

Public Class ItemRelationshipsByMarketplace
    Public Property MarketplaceId As String
    Public Property Relationships As List(Of ItemRelationship)
End Class

Public Class ItemRelationship
    ''' <summary>
    ''' Unlike most value properties in this file, Type is not nullable, so if it is never set it
    ''' holds the enum's zero value rather than Nothing.
    ''' </summary>
    Public Property Type As TypeEnum
    Public Property ChildAsins As List(Of String)
    Public Property ParentAsins As List(Of String)
    Public Property VariationTheme As ItemVariationTheme
End Class

Public Class ItemVariationTheme
    Public Property Attributes As List(Of String)
    Public Property Theme As String
End Class

Public Class ItemProductTypeByMarketplace
    Public Property MarketplaceId As String
    Public Property ProductType As String
End Class

Public Class ItemImagesByMarketplace
    Public Property MarketplaceId As String
    Public Property Images As List(Of ItemImage)
End Class

Public Class ItemImage
    Public Property VariantEnum As VariantEnum?
    Public Property Link As String
    Public Property Height As Integer?
    Public Property Width As Integer?
End Class

Public Class ItemIdentifiersByMarketplace
    Public Property MarketplaceId As String
    Public Property Identifiers As List(Of ItemIdentifierNew)
End Class

Public Class ItemIdentifierNew
    Public Property IdentifierType As String
    Public Property Identifier As String
End Class

Public Class ItemDimensionsByMarketplace
    Public Property MarketplaceId As String
    ''' <summary>
    ''' Item and Package are separate Dimensions, so the product and its packaging can carry
    ''' different measurements.
    ''' </summary>
    Public Property Item As Dimensions
    Public Property Package As Dimensions
End Class

Public Class Dimensions
    Public Property Height As Dimension
    Public Property Length As Dimension
    Public Property Weight As Dimension
    Public Property Width As Dimension
End Class

Public Class Dimension
    Public Property Unit As String
    ''' <summary>
    ''' Value has meaning only together with Unit. For example, a Value of 2.5 can't be compared
    ''' with another Dimension's value until both Unit strings match.
    ''' </summary>
    Public Property Value As Decimal?
End Class

Public Class ItemSummaryByMarketplace
    Public Property Style As String
    Public Property Size As String
    Public Property PartNumber As String
    Public Property PackageQuantity As Integer?
    Public Property ModelNumber As String
    Public Property Manufacturer As String
    Public Property ItemName As String
    Public Property Color As String
    Public Property BrowseClassification As ItemBrowseClassification
    Public Property Brand As String
    Public Property MarketplaceId As String
    Public Property ItemClassification As ItemClassificationEnum?
    Public Property WebsiteDisplayGroup As String
    Public Property WebsiteDisplayGroupName As String
End Class

Public Class ItemBrowseClassification
    Public Property DisplayName As String
    Public Property ClassificationId As String
End Class
End Namespace
