Imports System.Web
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers

Namespace Symeren
''' <summary>
''' Vendor details for one marketplace. All members may be Nothing when absent. With Newtonsoft.Json
''' defaults, a name not in ReplenishmentCategoryEnum, or a non-numeric ManufacturerCode, makes
''' deserialization throw instead of leaving Nothing.
''' </summary>
Public Class ItemVendorDetailsByMarketplace
    ''' <summary>
    ''' Gets or sets the replenishment category.
    ''' </summary>
    Public Property ReplenishmentCategory As ReplenishmentCategoryEnum?

    ''' <summary>
    ''' Gets or sets the marketplace Id.
    ''' </summary>
    Public Property MarketplaceId As String

    ''' <summary>
    ''' Gets or sets the brand code.
    ''' </summary>
    Public Property BrandCode As String

    ''' <summary>
    ''' Gets or sets the manufacturer code.
    ''' </summary>
    Public Property ManufacturerCode As Integer?

    ''' <summary>
    ''' Gets or sets the manufacturer code parent.
    ''' </summary>
    Public Property ManufacturerCodeParent As String

    ''' <summary>
    ''' Gets or sets the product category.
    ''' </summary>
    Public Property ProductCategory As ItemVendorDetailsCategory

    ''' <summary>
    ''' Gets or sets the product group.
    ''' </summary>
    Public Property ProductGroup As String

    ''' <summary>
    ''' Gets or sets the product subcategory.
    ''' </summary>
    Public Property ProductSubcategory As ItemVendorDetailsCategory
End Class

''' <summary>
''' Used for both ProductCategory and ProductSubcategory: a display name paired with its value.
''' </summary>
Public Class ItemVendorDetailsCategory
    ''' <summary>
    ''' Gets or sets the display name.
    ''' </summary>
    Public Property DisplayName As String

    ''' <summary>
    ''' Gets or sets the value.
    ''' </summary>
    Public Property Value As String
End Class
End Namespace
