Namespace Symeren.CoreComponent.DataModel
''' <summary>One shipped order as a row of the shipping Excel sheet (frmJutyu).</summary>
Public Class ShippingReport
    Public Property Title As String
    Public Property ShippingName As String
    Public Property ShippingNo As String
    Public Property ListingPrice As String
    Public Property LandedPrice As String
End Class
End Namespace
