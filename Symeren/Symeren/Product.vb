' Builds a flat product record from one of two source shapes. One is an object exposing Asin,
' Identifiers, ProductTypes, Images, Dimensions, Summaries, Attributes and SalesRanks. The other
' is an XML element whose identifier, attribute, dimension and SalesRank children are found by tag
' name. Each constructor copies only values that are present and parsable, so anything absent
' leaves its field at the default (Nothing, 0 or Date's default) and Creators as an empty list.
' Both constructors scale package sizes and package weight with the same round-up rules. Both
' finish by sorting rank values together with their category strings and copying the three largest
' into the numbered SalesRank and ProductCategoryId fields.
Namespace Symeren
Public Class Product
    Public ASIN As String
    Public MarketplaceId As String
    Public Binding As String
    ''' <summary>
    ''' Created along with the instance, so it is never Nothing after any constructor; the
    ''' constructors only append to it.
    ''' </summary>
    Public Creators As New List(Of String)()
    Public Label As String
    Public Format As String
    ''' <summary>
    ''' Held as a whole number; both constructors store 0 when a list price is present but not
    ''' numeric.
    ''' </summary>
    Public ListPrice As Integer
    Public Manufacturer As String
    Public ProductGroup As String
    Public ProductTypeName As String
    ''' <summary>
    ''' Keeps Date's default value when no source date passes the IsDate check.
    ''' </summary>
    Public PublicationDate As Date
    Public Publisher As String
    Public SmallImageURL As String
    Public SmallImageHeight As Integer
    Public SmallImageWidth As Integer
    Public Studio As String
    Public Title As String


    ''' <summary>
    ''' Neither constructor assigns this flag, so a newly built instance holds False.
    ''' </summary>
    Public isCheck As Boolean

    ''' <summary>
    ''' Copied as given, without the scaling that the package fields receive.
    ''' </summary>
    Public ItemDimensionsWeight As Double

    ''' <summary>
    ''' Each package size is the source value times 2.54, rounded up to one decimal place.
    ''' </summary>
    Public PackageHeight As Double
    Public PackageLength As Double
    Public PackageWidth As Double
    ''' <summary>
    ''' Held as a whole number: the source weight times 453.592, rounded up. For example, 1.5 gives
    ''' 680.388, which becomes 681.
    ''' </summary>
    Public PackageWeight As Integer

    ''' <summary>
    ''' Slot 1 holds the largest rank value found, slot 2 the next and slot 3 the third. Each
    ''' ProductCategoryId holds the category that arrived with that rank, and unfilled slots keep 0
    ''' and Nothing.
    ''' </summary>
    Public SalesRank1 As Integer
    Public ProductCategoryId1 As String
    Public SalesRank2 As Integer
    Public ProductCategoryId2 As String
    Public SalesRank3 As Integer
    Public ProductCategoryId3 As String

    ''' <summary>
    ''' Leaves every field at its default, with Creators empty.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Reads only the first element of each list it uses (Identifiers, ProductTypes, Images,
    ''' Dimensions, Summaries, SalesRanks) and skips a section when its container is Nothing.
    ''' </summary>
    Sub New(ByVal item As Item)
        If Not IsNothing(item.Asin) Then
            Me.ASIN = item.Asin
        End If

        If Not IsNothing(item.Identifiers) AndAlso Not IsNothing(item.Identifiers(0).MarketplaceId) Then
            Me.MarketplaceId = item.Identifiers(0).MarketplaceId
        End If

        If Not IsNothing(item.ProductTypes) Then
            Me.ProductTypeName = item.ProductTypes(0).ProductType
        End If

        ' Scans the first image set in order and keeps the first link containing "SL75"; Exit For
        ' stops later matches from overwriting it. Height and width are copied only when numeric,
        ' otherwise they stay 0. If no link matches, all three image fields keep their defaults.
        If Not IsNothing(item.Images) AndAlso Not IsNothing(item.Images(0).Images) Then
            For Each image In item.Images(0).Images
                If image.Link.Contains("SL75") Then
                    Me.SmallImageURL = image.Link
                    If IsNumeric(image.Height) Then Me.SmallImageHeight = image.Height
                    If IsNumeric(image.Width) Then Me.SmallImageWidth = image.Width
                    Exit For
                End If
            Next
        End If

        If Not IsNothing(item.Dimensions) Then
            If Not IsNothing(item.Dimensions(0).Package) Then
                ' Multiplies each package size by 2.54 and by 10, rounds up, then divides by 10,
                ' which rounds upward to one decimal. For example, 4.3 gives 109.22, then ceiling
                ' 110, then 11.0. Each size is guarded on its own, so a missing width does not
                ' block height or length.
                If Not IsNothing(item.Dimensions(0).Package.Height) AndAlso IsNumeric(item.Dimensions(0).Package.Height.Value) Then Me.PackageHeight = Decimal.Divide(Math.Ceiling(Convert.ToDouble(item.Dimensions(0).Package.Height.Value) * 2.54 * 10), 10)
                If Not IsNothing(item.Dimensions(0).Package.Length) AndAlso IsNumeric(item.Dimensions(0).Package.Length.Value) Then Me.PackageLength = Decimal.Divide(Math.Ceiling(Convert.ToDouble(item.Dimensions(0).Package.Length.Value) * 2.54 * 10), 10)
                If Not IsNothing(item.Dimensions(0).Package.Width) AndAlso IsNumeric(item.Dimensions(0).Package.Width.Value) Then Me.PackageWidth = Decimal.Divide(Math.Ceiling(Convert.ToDouble(item.Dimensions(0).Package.Width.Value) * 2.54 * 10), 10)
                ' Multiplies weight by 453.592 and rounds up to a whole number, with no decimal
                ' step. For example, 2 gives 907.184, which becomes 908.
                If Not IsNothing(item.Dimensions(0).Package.Weight) AndAlso IsNumeric(item.Dimensions(0).Package.Weight.Value) Then Me.PackageWeight = Math.Ceiling(Convert.ToDouble(item.Dimensions(0).Package.Weight.Value) * 453.592)
            End If

            ' Reads item weight from the Item block rather than Package and stores it without
            ' scaling.
            If Not IsNothing(item.Dimensions(0).Item) AndAlso Not IsNothing(item.Dimensions(0).Item.Weight) AndAlso IsNumeric(item.Dimensions(0).Item.Weight.Value) Then Me.ItemDimensionsWeight = CDbl(item.Dimensions(0).Item.Weight.Value)
        End If

        ' Takes ProductGroup from the first summary's display group name, when that name is
        ' present.
        If Not IsNothing(item.Summaries) AndAlso Not IsNothing(item.Summaries(0)) Then
            If Not IsNothing(item.Summaries(0).WebsiteDisplayGroupName) Then
                Me.ProductGroup = item.Summaries(0).WebsiteDisplayGroupName
            End If
        End If

        If Not IsNothing(item.Attributes) Then
            ' Each entry in the "author" list adds its "value" to Creators, in source order.
            If item.Attributes.Keys.Contains("author") Then
                If Not IsNothing(item.Attributes("author")) Then
                    For Each author In item.Attributes("author")
                        Me.Creators.Add(author("value"))
                    Next
                End If
            End If

            If item.Attributes.Keys.Contains("binding") Then
                If Not IsNothing(item.Attributes("binding")) Then
                    Me.Binding = item.Attributes("binding")(0)("value")
                End If
            End If

            ' The first "manufacturer" value fills Label here and also Manufacturer, Publisher and
            ' Studio below, so all four hold the same text for this source.
            If item.Attributes.Keys.Contains("manufacturer") Then
                If Not IsNothing(item.Attributes("manufacturer")) Then
                    Me.Label = item.Attributes("manufacturer")(0)("value")
                End If
            End If

            ' A non-numeric list price is stored as 0; when the key is absent, ListPrice keeps its
            ' default of 0.
            If item.Attributes.Keys.Contains("list_price") Then
                If Not IsNothing(item.Attributes("list_price")) Then
                    If IsNumeric(item.Attributes("list_price")(0)("value")) Then
                        Me.ListPrice = item.Attributes("list_price")(0)("value")
                    Else
                        Me.ListPrice = 0
                    End If
                End If
            End If

            If item.Attributes.Keys.Contains("format") Then
                If Not IsNothing(item.Attributes("format")) Then
                    Me.Format = item.Attributes("format")(0)("value")
                End If
            End If

            If item.Attributes.Keys.Contains("manufacturer") Then
                If Not IsNothing(item.Attributes("manufacturer")) Then
                    Me.Manufacturer = item.Attributes("manufacturer")(0)("value")
                End If
            End If

            ' Converts the first value to text and checks it with IsDate before assigning. An
            ' unparsable date therefore leaves PublicationDate at its default instead of failing
            ' the conversion.
            If item.Attributes.Keys.Contains("publication_date") Then
                If Not IsNothing(item.Attributes("publication_date")) AndAlso IsDate(item.Attributes("publication_date")(0)("value").ToString) Then
                    Me.PublicationDate = item.Attributes("publication_date")(0)("value").ToString
                End If
            End If

            If item.Attributes.Keys.Contains("manufacturer") Then
                If Not IsNothing(item.Attributes("manufacturer")) Then
                    Me.Publisher = item.Attributes("manufacturer")(0)("value")
                End If
            End If

            If item.Attributes.Keys.Contains("manufacturer") Then
                If Not IsNothing(item.Attributes("manufacturer")) Then
                    Me.Studio = item.Attributes("manufacturer")(0)("value")
                End If
            End If

            ' Title becomes "[-]" only when the key exists with no value; when the key is missing,
            ' Title stays Nothing.
            If item.Attributes.Keys.Contains("item_name") Then
                If Not IsNothing(item.Attributes("item_name")) Then
                    Me.Title = item.Attributes("item_name")(0)("value")
                Else
                    Me.Title = "[-]"
                End If
            End If
        End If

        Dim i As Integer = 0

        ' Both arrays start empty, so when SalesRanks is missing or empty the sort below gets
        ' zero-length arrays. The copy loop then runs zero times and the rank fields stay at 0 and
        ' Nothing.
        Dim salesrank() As Integer = {}
        Dim category() As String = {}

        If Not IsNothing(item.SalesRanks) AndAlso item.SalesRanks.Count > 0 AndAlso Not IsNothing(item.SalesRanks(0)) Then
            ' Sizes two parallel arrays with one slot per classification rank plus one per
            ' display-group rank. For example, 2 classification ranks and 1 display-group rank
            ' give length 3: indices 0 and 1 come from classifications, and index 2 comes from
            ' DisplayGroupRanks(0).
            ReDim salesrank(item.SalesRanks(0).ClassificationRanks.Count + item.SalesRanks(0).DisplayGroupRanks.Count - 1)
            ReDim category(item.SalesRanks(0).ClassificationRanks.Count + item.SalesRanks(0).DisplayGroupRanks.Count - 1)
            ' Fills the front of the arrays with classification ranks, each paired with its
            ' ClassificationId.
            For i = 0 To item.SalesRanks(0).ClassificationRanks.Count - 1
                Dim categoryId As String = ""
                Dim rank As String = 0

                If item.SalesRanks(0).ClassificationRanks.Count > 0 Then
                    categoryId = item.SalesRanks(0).ClassificationRanks(i).ClassificationId
                    category(i) = categoryId

                    rank = item.SalesRanks(0).ClassificationRanks(i).Rank.Value
                    salesrank(i) = rank
                End If
            Next
            ' Fills the remaining slots with display-group ranks; subtracting the classification
            ' count maps array index i back to a zero-based display-group index. The category
            ' stored here is the display group name, so the ProductCategoryId fields may hold
            ' either kind of identifier.
            For i = item.SalesRanks(0).ClassificationRanks.Count To salesrank.Count - 1
                Dim categoryId As String = ""
                Dim rank As String = 0

                If item.SalesRanks(0).DisplayGroupRanks.Count > 0 Then
                    categoryId = item.SalesRanks(0).DisplayGroupRanks(i - item.SalesRanks(0).ClassificationRanks.Count).WebsiteDisplayGroup
                    category(i) = categoryId

                    rank = item.SalesRanks(0).DisplayGroupRanks(i - item.SalesRanks(0).ClassificationRanks.Count).Rank.Value
                    salesrank(i) = rank
                End If
            Next
        End If

        ' Sorts ranks ascending and moves each category string with its rank, keeping the pairs
        ' aligned. For example, ranks {500, 12, 3000} with categories {A, B, C} become {12, 500,
        ' 3000} and {B, A, C}.
        Array.Sort(salesrank, category)

        ' Walks from the end so the largest rank lands in slot 1, the next in slot 2 and the third
        ' in slot 3; other indices match no branch and are dropped. With the sorted example,
        ' SalesRank1 is 3000 (C), SalesRank2 is 500 (A) and SalesRank3 is 12 (B). With fewer than
        ' three ranks, the unused slots keep 0 and Nothing.
        For i = salesrank.Length - 1 To 0 Step -1
            If (i = salesrank.Length - 1) Then
                Me.SalesRank1 = salesrank(i)
                Me.ProductCategoryId1 = category(i)
            ElseIf (i = salesrank.Length - 2) Then
                Me.SalesRank2 = salesrank(i)
                Me.ProductCategoryId2 = category(i)
            ElseIf (i = salesrank.Length - 3) Then
                Me.SalesRank3 = salesrank(i)
                Me.ProductCategoryId3 = category(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the record from an XML element, locating each value by tag name. GetElementsByTagName
    ''' matches the qualified name among all descendants, so attribute lookups depend on the literal
    ''' "ns2:" prefix, and each chain takes the first match at every level. Identifier and attribute
    ''' text is trimmed before use.
    ''' </summary>
    Sub New(ByVal OfferListing As System.Xml.XmlElement)
        ' MarketplaceId and ASIN come from the first MarketplaceASIN inside the first Identifiers
        ' element; each is skipped on its own when absent.
        If OfferListing.GetElementsByTagName("Identifiers").Count > 0 Then
            If OfferListing.GetElementsByTagName("Identifiers")(0).GetElementsByTagName("MarketplaceASIN").Count > 0 Then
                If OfferListing.GetElementsByTagName("Identifiers")(0).GetElementsByTagName("MarketplaceASIN")(0).GetElementsByTagName("MarketplaceId").Count > 0 Then
                    Me.MarketplaceId = OfferListing.GetElementsByTagName("Identifiers")(0).GetElementsByTagName("MarketplaceASIN")(0).GetElementsByTagName("MarketplaceId")(0).InnerText.Trim
                End If

                If OfferListing.GetElementsByTagName("Identifiers")(0).GetElementsByTagName("MarketplaceASIN")(0).GetElementsByTagName("ASIN").Count > 0 Then
                    Me.ASIN = OfferListing.GetElementsByTagName("Identifiers")(0).GetElementsByTagName("MarketplaceASIN")(0).GetElementsByTagName("ASIN")(0).InnerText.Trim
                End If
            End If
        End If

        ' Everything from Binding through Title needs an ns2:ItemAttributes element. Item and
        ' package dimensions are looked up separately under the same first AttributeSets.
        If OfferListing.GetElementsByTagName("AttributeSets").Count > 0 Then
            If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes").Count > 0 Then
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Binding").Count > 0 Then
                    Me.Binding = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Binding")(0).InnerText.Trim
                End If

                ' Each ns2:Creator element adds one trimmed entry to Creators, in document order.
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Creator").Count > 0 Then
                    For Each Creator As System.Xml.XmlElement In OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Creator")
                        Me.Creators.Add(Creator.InnerText.Trim)
                    Next
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Label").Count > 0 Then
                    Me.Label = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Label")(0).InnerText.Trim
                End If

                ' ListPrice is set to 0 when the element is missing or its Amount is not numeric.
                ' When ListPrice exists without an Amount, the field is left unchanged, which for
                ' a new instance is also 0.
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ListPrice").Count > 0 Then
                    If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ListPrice")(0).GetElementsByTagName("ns2:Amount").Count > 0 Then
                        If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ListPrice")(0).GetElementsByTagName("ns2:Amount")(0).InnerText.Trim) Then
                            Me.ListPrice = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ListPrice")(0).GetElementsByTagName("ns2:Amount")(0).InnerText.Trim
                        Else
                            Me.ListPrice = 0
                        End If

                    End If
                Else
                    Me.ListPrice = 0
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Format").Count > 0 Then
                    Me.Format = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Format")(0).InnerText.Trim
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Manufacturer").Count > 0 Then
                    Me.Manufacturer = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Manufacturer")(0).InnerText.Trim
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ProductGroup").Count > 0 Then
                    Me.ProductGroup = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ProductGroup")(0).InnerText.Trim
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ProductTypeName").Count > 0 Then
                    Me.ProductTypeName = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ProductTypeName")(0).InnerText.Trim
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:PublicationDate").Count > 0 Then
                    If IsDate(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:PublicationDate")(0).InnerText.Trim) Then
                        Me.PublicationDate = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:PublicationDate")(0).InnerText.Trim
                    End If
                End If

                ' ReleaseDate is checked after PublicationDate, so when both hold valid dates,
                ' ReleaseDate is the one kept.
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ReleaseDate").Count > 0 Then
                    If IsDate(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ReleaseDate")(0).InnerText.Trim) Then
                        Me.PublicationDate = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:ReleaseDate")(0).InnerText.Trim
                    End If
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Publisher").Count > 0 Then
                    Me.Publisher = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Publisher")(0).InnerText.Trim
                End If

                ' Takes the image URL, height and width from the first ns2:SmallImage; height and
                ' width are kept only if numeric.
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage").Count > 0 Then
                    If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:URL").Count > 0 Then
                        Me.SmallImageURL = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:URL")(0).InnerText.Trim
                    End If

                    If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:Height").Count > 0 Then
                        If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:Height")(0).InnerText.Trim) Then
                            Me.SmallImageHeight = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:Height")(0).InnerText.Trim
                        End If
                    End If

                    If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:Width").Count > 0 Then
                        If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:Width")(0).InnerText.Trim) Then
                            Me.SmallImageWidth = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:SmallImage")(0).GetElementsByTagName("ns2:Width")(0).InnerText.Trim
                        End If
                    End If
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Studio").Count > 0 Then
                    Me.Studio = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Studio")(0).InnerText.Trim
                End If

                ' Title falls back to "[-]" when ItemAttributes exists but has no ns2:Title; if
                ' ItemAttributes is missing, Title stays Nothing.
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Title").Count > 0 Then
                    Me.Title = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemAttributes")(0).GetElementsByTagName("ns2:Title")(0).InnerText.Trim
                Else
                    Me.Title = "[-]"
                End If
            End If

            ' Stores item weight as the trimmed text converted to Double, with no scaling.
            If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemDimensions").Count > 0 Then
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemDimensions")(0).GetElementsByTagName("ns2:Weight").Count > 0 Then
                    If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemDimensions")(0).GetElementsByTagName("ns2:Weight")(0).InnerText.Trim) Then
                        Me.ItemDimensionsWeight = OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:ItemDimensions")(0).GetElementsByTagName("ns2:Weight")(0).InnerText.Trim
                    End If
                End If
            End If

            ' Uses the same rounding as the other constructor, written with plain division. For
            ' example, a height of 10 gives 10 times 2.54 times 10 = 254, ceiling 254, then 25.4.
            If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions").Count > 0 Then
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Height").Count > 0 Then
                    If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Height")(0).InnerText.Trim) Then
                        Me.PackageHeight = Math.Ceiling(CDbl(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Height")(0).InnerText.Trim) * 2.54 * 10) / 10
                    End If
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Length").Count > 0 Then
                    If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Length")(0).InnerText.Trim) Then
                        Me.PackageLength = Math.Ceiling(CDbl(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Length")(0).InnerText.Trim) * 2.54 * 10) / 10
                    End If
                End If

                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Width").Count > 0 Then
                    If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Width")(0).InnerText.Trim) Then
                        Me.PackageWidth = Math.Ceiling(CDbl(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Width")(0).InnerText.Trim) * 2.54 * 10) / 10
                    End If
                End If

                ' Weight follows the same multiply-and-round-up rule as the other constructor and
                ' ends as a whole number.
                If OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Weight").Count > 0 Then
                    If IsNumeric(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Weight")(0).InnerText.Trim) Then
                        Me.PackageWeight = Math.Ceiling(CDbl(OfferListing.GetElementsByTagName("AttributeSets")(0).GetElementsByTagName("ns2:PackageDimensions")(0).GetElementsByTagName("ns2:Weight")(0).InnerText.Trim) * 453.592)
                    End If
                End If
            End If
        End If

        ' Sizes both arrays to the number of SalesRank elements found anywhere under the element.
        ' With zero matches they are empty, and every rank field keeps its default.
        Dim salesrank() As Integer = {}
        ReDim salesrank(OfferListing.GetElementsByTagName("SalesRank").Count - 1)

        Dim category() As String = {}
        ReDim category(OfferListing.GetElementsByTagName("SalesRank").Count - 1)

        ' Pairs each SalesRank's ProductCategoryId and Rank by position. An entry without Rank
        ' leaves its slot at 0 and one without ProductCategoryId leaves its category as Nothing;
        ' such entries still take part in the sort.
        For i As Integer = 0 To OfferListing.GetElementsByTagName("SalesRank").Count - 1
            Dim categoryId As String = ""
            Dim rank As String = 0

            If OfferListing.GetElementsByTagName("SalesRank")(i).GetElementsByTagName("ProductCategoryId").Count > 0 Then
                categoryId = OfferListing.GetElementsByTagName("SalesRank")(i).GetElementsByTagName("ProductCategoryId")(0).InnerText
                category(i) = categoryId
            End If

            If OfferListing.GetElementsByTagName("SalesRank")(i).GetElementsByTagName("Rank").Count > 0 Then
                rank = OfferListing.GetElementsByTagName("SalesRank")(i).GetElementsByTagName("Rank")(0).InnerText
                salesrank(i) = rank
            End If
        Next

        ' Sorts ranks ascending and carries their categories with them, as in the other
        ' constructor.
        Array.Sort(salesrank, category)

        ' Copies the three largest ranks into slots 1 to 3, largest first; anything beyond the
        ' third is ignored.
        For i As Integer = salesrank.Length - 1 To 0 Step -1
            If (i = salesrank.Length - 1) Then
                Me.SalesRank1 = salesrank(i)
                Me.ProductCategoryId1 = category(i)
            ElseIf (i = salesrank.Length - 2) Then
                Me.SalesRank2 = salesrank(i)
                Me.ProductCategoryId2 = category(i)
            ElseIf (i = salesrank.Length - 3) Then
                Me.SalesRank3 = salesrank(i)
                Me.ProductCategoryId3 = category(i)
            End If
        Next
    End Sub
End Class
End Namespace
