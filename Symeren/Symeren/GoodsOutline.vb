' Holds the summary of one product item as a plain data object: title, publisher, author, shipping
' state, prices, rank, review figures, image link, identifiers and package dimensions. The full
' constructor fills the backing fields in one call and trims the title. The parameterless
' constructor leaves every field at its default, and callers fill such objects through the
' writable properties. Several values can only be given through the full constructor, because
' their properties have no setter.
Namespace Symeren
Public Class GoodsOutline
   Private strTitle As String
   Private strPublisher As String
   Private strAuthor As String
   Private strShippingState As String
   Private strPublicationDate As String
   Private intPrice As Integer
   Private intRank As Integer
   Private dblRecommend As Double
   Private intReview As Integer
   Private strImageURL As String
   Private strGenre As String
   Private intIdType As Integer
   Private strASIN As String
   Private strJAN As String
   ''' <summary>
   ''' The four package fields are declared as String but receive and return Double values. Each
   ''' dimension is therefore converted to text when stored and converted back to Double when read
   ''' through its property.
   ''' </summary>
   Private strPackageHeight As String
   Private strPackageLength As String
   Private strPackageWidth As String
   Private strPackageWeight As String
   Private strBinding As String
   ''' <summary>
   ''' Neither constructor touches these public fields, so they keep Nothing or 0 until a caller
   ''' assigns them directly.
   ''' </summary>
   Public Availability As String
   Public AvailabilityType As String
   Public MinimumHours As Integer
   Public MaximumHours As Integer

   Public Sub New(Title As String, Publisher As String, _
                  Author As String, ShippingState As String, _
                  PublicationDate As String, _
                  Price As Integer, Rank As Integer, _
                  Recommend As Double, Review As Integer, _
                  ImageURL As String, genre As String, _
                  IdType As Integer, ASIN As String, _
                  PackageHeight As Double, PackageLength As Double, PackageWidth As Double, PackageWeight As Double, _
                  Binding As String)
      ' Titles longer than 100 characters keep only their first 100, so a 130-character title
      ' loses its last 30. A Nothing title is stored as Nothing, because the AndAlso check skips
      ' Substring.
      If Title IsNot Nothing AndAlso Title.Length > 100 Then
         Title = Title.Substring(0, 100)
      End If
      strTitle = Title
      strPublisher = Publisher
      strAuthor = Author
      strShippingState = ShippingState
      strPublicationDate = PublicationDate
      intPrice = Price
      intRank = Rank
      dblRecommend = Recommend
      intReview = Review
      strImageURL = ImageURL
      strASIN = ASIN
      strGenre = genre
      intIdType = IdType
      strPackageHeight = PackageHeight
      strPackageLength = PackageLength
      strPackageWidth = PackageWidth
      strPackageWeight = PackageWeight
      strBinding = Binding
   End Sub
   ''' <summary>
   ''' Leaves every field at its default, so read-only properties such as Publisher or ASIN return
   ''' Nothing or 0 for objects made this way.
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Unlike the constructor, this setter does not trim, so a title assigned here may exceed 100
   ''' characters.
   ''' </summary>
   Public Property Title As String
      Get
         Return strTitle
      End Get
      Set(value As String)
         strTitle = value
      End Set
   End Property

   ''' <summary>
   ''' Publisher, Author, Recommend, Review, ImageURL, Genre, IdType, ASIN and Binding have no
   ''' setters; their values come only from the full constructor.
   ''' </summary>
   Public ReadOnly Property Publisher As String
      Get
         Return strPublisher
      End Get
   End Property

   Public ReadOnly Property Author As String
      Get
         Return strAuthor
      End Get
   End Property

   Public Property ShippingState As String
      Get
         Return strShippingState
      End Get
      Set(value As String)
         strShippingState = value
      End Set
   End Property

   Public Property PublicationDate As String
      Get
         Return strPublicationDate
      End Get
      Set(value As String)
         strPublicationDate = value
      End Set
   End Property

   Public Property Price As Integer
      Get
         Return intPrice
      End Get
      Set(value As Integer)
         intPrice = value
      End Set
   End Property

   Public Property Rank As Integer
      Get
         Return intRank
      End Get
      Set(value As Integer)
         intRank = value
      End Set
   End Property

   Public ReadOnly Property Recommend As Double
      Get
         Return dblRecommend
      End Get
   End Property

   Public ReadOnly Property Review As Integer
      Get
         Return intReview
      End Get
   End Property

   Public ReadOnly Property ImageURL As String
      Get
         Return strImageURL
      End Get
   End Property

   Public ReadOnly Property Genre As String
      Get
         Return strGenre
      End Get
   End Property

   Public ReadOnly Property IdType As Integer
      Get
         Return intIdType
      End Get
   End Property

   Public ReadOnly Property ASIN As String
      Get
         Return strASIN
      End Get
   End Property

   ''' <summary>
   ''' Returns the stored text converted back to Double; a value set here goes through the same
   ''' String field that the constructor uses.
   ''' </summary>
   Public Property PackageHeight As Double
      Get
         Return strPackageHeight
      End Get
      Set(value As Double)
         strPackageHeight = value
      End Set
   End Property

   Public Property PackageLength As Double
      Get
         Return strPackageLength
      End Get
      Set(value As Double)
         strPackageLength = value
      End Set
   End Property

   Public Property PackageWidth As Double
      Get
         Return strPackageWidth
      End Get
      Set(value As Double)
         strPackageWidth = value
      End Set
   End Property

   Public Property PackageWeight As Double
      Get
         Return strPackageWeight
      End Get
      Set(value As Double)
         strPackageWeight = value
      End Set
   End Property

   Public ReadOnly Property Binding As String
      Get
         Return strBinding
      End Get
   End Property
End Class
End Namespace
