Namespace Symeren
''' <summary>
''' Mutable record with only public fields and no logic; as a class, instances are passed by
''' reference, so a change made through one variable is seen by every holder.
''' </summary>
Public Class ExcelFileNaiyo
  Public Title As String
  Public SKU As String
  Public PurchasePrice As Integer
  Public CurrentPrice As Integer
  Public ItemCondition As Integer
  Public ItemNote As String
  Public Text_Asin As String
  Public Text_JanCode As String
  Public WillShipInternationally As Integer
  Public NotPriceChange As Boolean
  Public Quantity As Integer
  Public LowPrice As Integer
  Public HighPrice As Integer
  Public isFBA As Boolean
  Public Gene As String
  Public ShipGroup As String
  Public ShippingPrice As Integer
  Public HandlingTime As Integer
  Public isDBFind As Boolean
  Public isUpdate As Boolean
  Public isInsert As Boolean
  Public isDelete As Boolean
  Public isHenkan As Boolean
  Public isProduct As Boolean
  Public OneFindNum As Integer
  Public GoodsID As Integer
  Public ProductId As String
  ''' <summary>
  ''' This and ExhibitDate are value-type Dates, so when unassigned they hold Date.MinValue, which
  ''' is what Nothing means for Date.
  ''' </summary>
  Public PriceUpDate As Date
  Public ProductIdType As Integer
  Public ProductGroup As String
  Public ExhibitDate As Date
  ''' <summary>
  ''' Stays Nothing until assigned, so check it before use.
  ''' </summary>
  Public DB_Item As Goods
End Class
End Namespace
