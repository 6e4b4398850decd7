' Turns one offer XML element into an OtherSeller that holds price, seller, availability and
' condition data, and also holds a small serializable Report record. The XML constructor reads the
' element; SetShippingPrice must run after it, because it reads the parsed price and the two
' fulfilment flags to fill ShippingPrice and Totalprice. CompareTo orders sellers by Totalprice,
' so sorting before SetShippingPrice has run compares zeros. DispCondition and DispCondition4K
' turn the stored condition code back into labels. Report has fields and an empty constructor and
' no logic.
Option Strict On
Imports Symeren
Imports Newtonsoft.Json


Namespace Symeren
Public Class OtherSeller
    Implements IComparable
    Private intPrice As Integer
    Private intConditionSymeren As Integer
    Private intConditionAmazon As Integer
    Private strSellerID As String
    Private strSellerName As String
    ''' <summary>
    ''' Shares its storage with the Feedback property. The XML constructor compares it against 10
    ''' and 300000 to set the beginner and big-shop flags.
    ''' </summary>
    Public intFeedback As Integer
    Private charUorC As Char
    Private isBegginer As Boolean
    Private isBigShop As Boolean
    Private strComment As String
    ''' <summary>
    ''' Of the public fields from here down, the XML constructor fills only Availability,
    ''' AvailabilityType, MinimumHours, MaximumHours, IsFBA and IsEligibleForSuperSaverShipping. The
    ''' others keep their defaults unless they are set from outside this class.
    ''' </summary>
    Public Ranking As Integer
    Public AmazonAsin As String
    Public SellerPositiveFeedbackRating As Integer
    Public Availability As String
    Public AvailabilityType As String
    Public MinimumHours As Integer
    Public MaximumHours As Integer
    Public IsFBA As Boolean
    Public IsEligibleForSuperSaverShipping As Boolean
    ''' <summary>
    ''' ShippingPrice and Totalprice are written only by SetShippingPrice.
    ''' </summary>
    Public ShippingPrice As Integer
    Public Totalprice As Integer
    Public AmazonPoint As Integer
    Public isAmazon As Boolean
    Public isCart As Boolean
    Public isbelongsToRequester As Boolean
    Public isNew As Boolean
    Public isPriceOK As Boolean
    Public isMultipleOffersAtLowestPrice As Boolean
    Public sellID As String

    ''' <summary>
    ''' The fulfilment flags are checked before Genre, so an FBA offer never uses a genre amount.
    ''' For example, with IsFBA true, no super saver and intPrice 1200, the result is 300 with a
    ''' Totalprice of 1500; at intPrice 1500 it is 0 with a Totalprice of 1500.
    ''' </summary>
    Public Sub SetShippingPrice(ByVal Genre As String)
        If IsFBA AndAlso IsEligibleForSuperSaverShipping Then
            ShippingPrice = 0
        ElseIf IsFBA AndAlso Not IsEligibleForSuperSaverShipping Then
            ' The threshold is inclusive, so exactly 1500 already gets 0.
            If intPrice >= 1500 Then
                ShippingPrice = 0
            Else
                ShippingPrice = 300
            End If
        ElseIf Genre = "Video" Then
            ShippingPrice = Symeren.UtilSymeren.SouryouVideo
        ElseIf Genre = "Book" Then
            ShippingPrice = Symeren.UtilSymeren.SouryouBook
        Else
            ShippingPrice = Symeren.Parameters.SouryouOther
        End If
        ' Adding in Long keeps a clamped price from overflowing. If intPrice is Integer.MaxValue
        ' and 300 is added, Totalprice stays at Integer.MaxValue.
        Totalprice = CInt(Math.Min(CLng(intPrice) + ShippingPrice, CLng(Integer.MaxValue)))
    End Sub

    ''' <summary>
    ''' Values are joined by single spaces, and unset strings appear as empty gaps.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return strSellerName & " " & intPrice & " " & intConditionSymeren & " " & Availability & " " & AvailabilityType & " " & MinimumHours & " " & MaximumHours
    End Function

    ''' <summary>
    ''' GetElementsByTagName searches all descendants of offer, and each lookup takes the first
    ''' match. IsFulfilledByAmazon, IsEligibleForSuperSaverShipping and Condition are read without a
    ''' presence check. The fields are filled in order, so an early Return in the condition block
    ''' keeps everything set before it.
    ''' </summary>
    Public Sub New(ByVal offer As System.Xml.XmlElement)
        Dim Merchant As Xml.XmlElement
        Merchant = CType(offer.GetElementsByTagName("Merchant").Item(0), Xml.XmlElement)
        If offer.GetElementsByTagName("ConditionNote").Item(0) IsNot Nothing Then
            strComment = offer.GetElementsByTagName("ConditionNote").Item(0).InnerText
        End If
        If offer.GetElementsByTagName("Price").Item(0) IsNot Nothing Then
            Dim StrPrice As String = CType(offer.GetElementsByTagName("Price").Item(0), Xml.XmlElement).GetElementsByTagName("Amount").Item(0).InnerText
            ' Amounts of Integer.MaxValue or more are clamped. A non-numeric amount is logged and
            ' replaced by 5000, and a missing Price element leaves intPrice at 0.
            If IsNumeric(StrPrice) Then
                If CDbl(StrPrice) >= CDbl(Integer.MaxValue) Then
                    intPrice = Integer.MaxValue
                Else
                    ' CInt rounds a fractional amount to a whole number.
                    intPrice = CInt(StrPrice)
                End If
            Else
                UtilSymeren.ErrorLog("OtherSeller.newのIsNumeric(strPrice)で失敗：" & StrPrice, False)
                intPrice = 5000
            End If
        End If
        If CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("Availability").Count > 0 Then
            Availability = CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("Availability").Item(0).InnerText
        End If
        If CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("AvailabilityType").Count > 0 Then
            AvailabilityType = CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("AvailabilityType").Item(0).InnerText
        End If

        If Merchant.GetElementsByTagName("GlancePage").Item(0) IsNot Nothing Then
            ' The seller ID is the text between the first and second "=" of GlancePage.
            strSellerID = Merchant.GetElementsByTagName("GlancePage").Item(0).InnerText.Split(CChar("="))(1)
        End If
        If Merchant.GetElementsByTagName("Name").Item(0) IsNot Nothing Then
            strSellerName = Merchant.GetElementsByTagName("Name").Item(0).InnerText
        End If
        If Merchant.GetElementsByTagName("TotalFeedback").Item(0) IsNot Nothing Then
            ' If TotalFeedback is missing, intFeedback stays 0. That counts as under 10 in the
            ' beginner check below.
            intFeedback = CInt(Merchant.GetElementsByTagName("TotalFeedback").Item(0).InnerText)
        End If
        If offer.GetElementsByTagName("OfferListing").Item(0) IsNot Nothing AndAlso
            CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("MinimumHours").Item(0) IsNot Nothing Then
            MinimumHours = CInt(CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("MinimumHours").Item(0).InnerText)
        End If
        If offer.GetElementsByTagName("OfferListing").Item(0) IsNot Nothing AndAlso
            CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("MaximumHours").Item(0) IsNot Nothing Then
            MaximumHours = CInt(CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("MaximumHours").Item(0).InnerText)
        End If
        ' Only the exact text "1" counts as true. Any other text, such as "0", gives False.
        IsFBA = CBool(IIf(CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("IsFulfilledByAmazon").Item(0).InnerText = "1", True, False))
        IsEligibleForSuperSaverShipping = CBool(IIf(CType(offer.GetElementsByTagName("OfferListing").Item(0), Xml.XmlElement).GetElementsByTagName("IsEligibleForSuperSaverShipping").Item(0).InnerText = "1", True, False))
        ' Both flags stay False when SellerID is Nothing or equals the one listed ID. Otherwise,
        ' feedback of 9 marks a beginner and feedback of 300000 or more marks a big shop.
        If SellerID IsNot Nothing AndAlso SellerID <> "AN1VRQENFRJN5" AndAlso intFeedback < 10 Then
            isBegginer = True
        Else
            isBegginer = False
        End If
        If SellerID IsNot Nothing AndAlso SellerID <> "AN1VRQENFRJN5" AndAlso intFeedback >= 300000 Then
            isBigShop = True
        Else
            isBigShop = False
        End If

        ' Every "&" is removed from the seller name after parsing.
        strSellerName = Replace(strSellerName, "&", "")

        ' ConditionAmazon gets a distinct code per condition, from 1 to 8 for used and
        ' collectible, 10 and 11 otherwise, and 9 is never set. ConditionSymeren gives the same
        ' grade to used and collectible of equal quality.
        If offer.GetElementsByTagName("Condition").Item(0).InnerText = "Used" Then
            ' The assignments in these Select blocks go through the ConditionAmazon and
            ' ConditionSymeren property setters, which write the backing fields.
            Select Case offer.GetElementsByTagName("SubCondition").Item(0).InnerText
                Case "mint"
                    ConditionAmazon = 1
                    ConditionSymeren = 3
                    charUorC = "U"c
                Case "verygood"
                    ConditionAmazon = 2
                    ConditionSymeren = 4
                    charUorC = "U"c
                Case "good"
                    ConditionAmazon = 3
                    ConditionSymeren = 5
                    charUorC = "U"c
                Case "acceptable"
                    ConditionAmazon = 4
                    ConditionSymeren = 6
                    charUorC = "U"c
                ' An unknown used subcondition ends the constructor here. Both condition codes
                ' stay 0 and charUorC is left unset, so DispCondition returns an empty label for
                ' this offer.
                Case Else
                    Return
            End Select
        ElseIf offer.GetElementsByTagName("Condition").Item(0).InnerText = "Collectible" Then
            Select Case offer.GetElementsByTagName("SubCondition").Item(0).InnerText
                Case "mint"
                    ConditionAmazon = 5
                    ConditionSymeren = 3
                    charUorC = "C"c
                Case "verygood"
                    ConditionAmazon = 6
                    ConditionSymeren = 4
                    charUorC = "C"c
                Case "good"
                    ConditionAmazon = 7
                    ConditionSymeren = 5
                    charUorC = "C"c
                Case "acceptable"
                    ConditionAmazon = 8
                    ConditionSymeren = 6
                    charUorC = "C"c
                ' The same early exit applies to an unknown collectible subcondition.
                Case Else
                    Return
            End Select
        ElseIf offer.GetElementsByTagName("Condition").Item(0).InnerText = "New" Then
            ConditionAmazon = 11
            ConditionSymeren = 1
            charUorC = "N"c
        Else
            ConditionAmazon = 10
            ConditionSymeren = 2
            charUorC = "R"c
        End If

    End Sub

    ''' <summary>
    ''' Sorting is ascending by Totalprice, for example 1800 against 1500 gives 300 and places the
    ''' first after the second. A Nothing argument counts as smaller. An argument that is not an
    ''' OtherSeller throws from CType.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim x As Integer
        If obj Is Nothing Then
            x = 1
        Else
            Return Me.Totalprice - CType(obj, OtherSeller).Totalprice
        End If
        Return x
    End Function

    ''' <summary>
    ''' Copies each argument into its field as given. Nothing is computed here: ShippingPrice,
    ''' Totalprice, IsFBA and the other public fields keep their defaults.
    ''' </summary>
    Public Sub New(ByVal Price As Integer, ByVal ConditionSymeren As Integer, ByVal ConditionAmazon As Integer, ByVal SellerID As String,
    ByVal SellerName As String, ByVal Feedback As Integer, ByVal UorC As Char, ByVal Begginer As Boolean, ByVal Comment As String, ByVal BigShop As Boolean)
        intPrice = Price
        intConditionSymeren = ConditionSymeren
        intConditionAmazon = ConditionAmazon
        strSellerID = SellerID
        strSellerName = SellerName
        intFeedback = Feedback
        charUorC = UorC
        isBegginer = Begginer
        strComment = Comment
        isBigShop = BigShop
    End Sub

    ''' <summary>
    ''' Leaves every field at its default, including price and condition codes of 0.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Unmapped codes such as 0 or 9 give an empty label. IsFBA still appends " F", so an FBA offer
    ''' with code 0 shows just " F".
    ''' </summary>
    Public Function DispCondition() As String
        Dim StrRet As String
        Select Case intConditionAmazon
            Case 1
                StrRet = "ユ－ほぼ新品"
            Case 2
                StrRet = "ユ－非常に良い"
            Case 3
                StrRet = "ユ－良い"
            Case 4
                StrRet = "ユ－可"
            Case 5
                StrRet = "コ－ほぼ新品"
            Case 6
                StrRet = "コ－非常に良い"
            Case 7
                StrRet = "コ－良い"
            Case 8
                StrRet = "コ－可"
            Case 10
                StrRet = "再生品"
            Case 11
                StrRet = "新品"
            Case Else
                StrRet = ""
        End Select
        If IsFBA Then
            StrRet = StrRet & " F"
        End If
        Return StrRet
    End Function
    ''' <summary>
    ''' Uses the same codes as DispCondition with shorter labels, and appends "F" without a space.
    ''' </summary>
    Public Function DispCondition4K() As String
        Dim StrRet As String
        Select Case intConditionAmazon
            Case 1
                StrRet = "Uほ新"
            Case 2
                StrRet = "U非良"
            Case 3
                StrRet = "U良"
            Case 4
                StrRet = "U可"
            Case 5
                StrRet = "Cほ新"
            Case 6
                StrRet = "C非良"
            Case 7
                StrRet = "C良"
            Case 8
                StrRet = "C可"
            Case 10
                StrRet = "再生"
            Case 11
                StrRet = "新品"
            Case Else
                StrRet = ""
        End Select
        If IsFBA Then
            StrRet = StrRet & "F"
        End If
        Return StrRet
    End Function


    Public Property Price() As Integer
        Get
            Return intPrice
        End Get
        Set(ByVal value As Integer)
            intPrice = value
        End Set
    End Property

    Public Property ConditionSymeren() As Integer
        Get
            Return intConditionSymeren
        End Get
        Set(ByVal value As Integer)
            intConditionSymeren = value
        End Set
    End Property

    Public Property ConditionAmazon() As Integer
        Get
            Return intConditionAmazon
        End Get
        Set(ByVal value As Integer)
            intConditionAmazon = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only and set only by the constructors. Begginer and BigShop are computed from it at
    ''' construction and are not recomputed later.
    ''' </summary>
    Public ReadOnly Property SellerID() As String
        Get
            Return strSellerID
        End Get
    End Property

    ''' <summary>
    ''' Setting this replaces the value the XML constructor derived from SellerID and feedback.
    ''' </summary>
    Public Property Begginer() As Boolean
        Get
            Return isBegginer
        End Get
        Set(ByVal value As Boolean)
            isBegginer = value
        End Set
    End Property


    Public Property BigShop() As Boolean
        Get
            Return isBigShop
        End Get
        Set(ByVal value As Boolean)
            isBigShop = value
        End Set
    End Property


    Public Property Comment() As String
        Get
            Return strComment
        End Get
        Set(ByVal value As String)
            strComment = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the name with "&amp;" removed when it came from XML. The field constructor stores
    ''' the name unchanged.
    ''' </summary>
    Public ReadOnly Property SellerName() As String
        Get
            Return strSellerName
        End Get
    End Property


    ''' <summary>
    ''' Writes the same field as the public intFeedback. Changing it does not update Begginer or
    ''' BigShop.
    ''' </summary>
    Public Property Feedback() As Integer
        Get
            Return intFeedback
        End Get
        Set(ByVal value As Integer)
            intFeedback = value
        End Set
    End Property
    ''' <summary>
    ''' The XML constructor sets U, C, N or R. The field constructor takes any character.
    ''' </summary>
    Public Property UorC() As Char
        Get
            Return charUorC
        End Get
        Set(ByVal value As Char)
            charUorC = value
        End Set
    End Property

End Class
''' <summary>
''' Holds integer amounts and the two halves of a SKU for serialization, with no validation or
''' derived values.
''' </summary>
<Serializable()> Public Class Report
    Public Kompo As Integer    '構成品損害賠償
    Public Souryou As Integer    '送料（フロント分に上乗せ）
    Public AMP As Integer    'AMP（おそらく注文者分のみ)
    Public Keitai As Integer    '携帯機器利用料(注文者分のみ)
    Public Kotu As Integer    '交通費
    Public Tool As Integer    '特殊工具
    Public Jinken As Integer    '特殊人件費
    Public Sonota As Integer    'その他にレコード追加
    Public SKUpre As String    '注文書の印字位置がわかりにくかったので追加40000円未満も出すけど残りを出す場合で追加。Skuの前半部分
    Public SKUpost As String    '注文書の印字位置がわかりにくかったので追加40000円未満も出すけど残りを出す場合で追加。Skuの後半部分
    ''' <summary>
    ''' All amounts start at 0 and both SKU parts start as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
