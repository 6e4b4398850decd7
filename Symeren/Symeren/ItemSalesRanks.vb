Namespace Symeren
''' <summary>SP-API catalog item: the rank in one classification (ItemSalesRanksByMarketplace.ClassificationRanks).</summary>
Public Class ItemClassificationSalesRank
    Public Property ClassificationId As String
    Public Property Rank As Integer?
End Class

''' <summary>SP-API catalog item: the rank in one website display group (ItemSalesRanksByMarketplace.DisplayGroupRanks).</summary>
Public Class ItemDisplayGroupSalesRank
    Public Property WebsiteDisplayGroup As String
    Public Property Rank As Integer?
End Class
End Namespace
