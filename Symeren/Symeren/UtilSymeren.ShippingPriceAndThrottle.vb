Imports System.IO
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports VBReport.CellReport
Imports System.Threading

Namespace Symeren
Partial Public Class UtilSymeren

    Public Shared Function ConvISBN(strIsbnNo As String) As String
        Dim v As Integer
        Dim VC As String
        ' The input must be exactly nine characters, each a digit; a non-digit makes CInt throw.
        ' The result is the same nine digits with one check character appended, ten characters in
        ' all.
        If Not strIsbnNo.Length = 9 Then Throw New ApplicationException("９桁必要です by UtilSymeren.ConvISBN")
        ' The nine digits are weighted 10 down to 2, from left to right, and the products are
        ' summed over this line and the next.
        v = CInt(Mid(strIsbnNo, 1, 1)) * 10 + CInt(Mid(strIsbnNo, 2, 1)) * 9 + CInt(Mid(strIsbnNo, 3, 1)) * 8 +
            CInt(Mid(strIsbnNo, 4, 1)) * 7 + CInt(Mid(strIsbnNo, 5, 1)) * 6 + CInt(Mid(strIsbnNo, 6, 1)) * 5
        v += CInt(Mid(strIsbnNo, 7, 1)) * 4 + CInt(Mid(strIsbnNo, 8, 1)) * 3 + CInt(Mid(strIsbnNo, 9, 1)) * 2
        ' The check value lies between 1 and 11. For "123456789" the sum is 140 + 70 = 210, and
        ' 210 Mod 11 is 1, so v is 10 and the result is "123456789X".
        v = 11 - (v Mod 11)
        ' A value of 10 is written as "X", and 11 (a sum divisible by 11) is written as "0". Every
        ' other value is already a single digit.
        Select Case v
            Case 10
                VC = "X"
            Case 11
                VC = "0"
            Case Else
                VC = CStr(v)
        End Select
        Return strIsbnNo + VC
    End Function

    Public Shared Sub SetStartPGInfo()
        ' Only SystemName values FBA (14) and FBA2016 (18) are accepted. Each sets the update
        ' package URL and the old startup program name, and any other value throws.
        If SystemName = FBA Then
            ZIPURL = UtilAzure.VendorUrl("https://www.vendor-site.example/symeren/version-up/StSymerenFBA.zip")
            OldStartPGName = "せど楽君FBA"
            Return
        End If

        If SystemName = FBA2016 Then
            ZIPURL = UtilAzure.VendorUrl("https://www.vendor-site.example/symeren/version-up/StSymeren2016.zip")
            OldStartPGName = "旧せど楽2016"
            Return
        End If

        Throw New ApplicationException("スタートアップPGに関する情報の設定にて、設定内容が正しくありません。")
    End Sub


    ''' <summary>
    ''' スタートアップPGの最新バージョンを取得する
    ''' </summary>
    ''' <returns>バージョン(1.0.0.0形式)</returns>
    ''' <remarks>取得できないときは空を返却する</remarks>
    Public Shared Function getStartPGNewVersion() As String
        Dim WC As Net.WebClient
        Dim tempPath As String
        Dim tempVer As String
        Dim versionLines() As String
        Dim returnStr As String = ""

        ' The version file is downloaded to a fixed TempStartVersion file in the application
        ' folder, read back with the system default encoding, then deleted.
        Try
            WC = New Net.WebClient
            tempPath = My.Application.Info.DirectoryPath & "\TempStartVersion"
            ' A copy left behind by an earlier run is removed before the download.
            If File.Exists(tempPath) Then File.Delete(tempPath)
            WC.DownloadFile(UtilAzure.VendorUrl("https://www.vendor-site.example/symeren/version-up/Version.txt"), tempPath)
        Catch ex As Exception
            ' A download failure is not reported. After a 100 ms pause with message pumping, the
            ' caller gets "", which is the same result as no version found.
            Thread.Sleep(MaxFree100)
            Application.DoEvents()
            Return ""
        Finally
            If WC IsNot Nothing Then WC.Dispose()
        End Try

        tempVer = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\TempStartVersion", System.Text.Encoding.Default)
        My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath & "\TempStartVersion", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        If tempVer = "" Then Return ""
        ' Lines are split on CR alone, so the LF of a CRLF file stays at the start of the next
        ' line. The Trim calls below remove it before the key is compared.
        versionLines = tempVer.Split(Chr(13))

        For Each L In versionLines
            If L.Split(":"c).Length > 1 Then
                ' The key searched for depends on SystemName, and the first matching line wins.
                ' For any other SystemName nothing matches, and "" is returned.
                If SystemName = FBA2016 Then
                    '「2016」のせど楽が起動してきた場合
                    If L.Split(":"c)(0).Trim = "StartSymeren2016" Then
                        returnStr = L.Split(":"c)(1).Trim
                        Exit For
                    End If
                ElseIf SystemName = FBA Then
                    '「FBA」のせど楽が起動してきた場合
                    If L.Split(":"c)(0).Trim = "StartSymeren" Then
                        returnStr = L.Split(":"c)(1).Trim
                        Exit For
                    End If
                End If
            End If
        Next

        Return returnStr
    End Function

    Public Shared Function getShippingPrice(GI As GoodsInfo) As Integer
        Dim price As Integer

        ' The checks run in priority order. A Media text containing "FBA" means no shipping
        ' charge, and next come the own Amazon data, the MWS lookup chain, and last the genre
        ' table.
        If GI.GoodsRegist.Media IsNot Nothing AndAlso GI.GoodsRegist.Media.Contains("FBA") Then Return 0

        If GI.objGoods IsNot Nothing AndAlso GI.objGoods.isMyAmazonDataGet Then Return GI.objGoods.myAmazonShippingPrice

        ' In the MWS branch, -1 means "not yet resolved". Each later step runs only while price is
        ' still negative, so the first step that yields a value of zero or more decides the
        ' result.
        If GI.isMWS Then
            '---------------------
            'カテゴリから最も安い送料を探す
            '---------------------
            price = -1
            ' A numeric ShippingPrice stored in the goods' extra fields takes precedence. Because
            ' only negative values continue the search, a stored "0" ends it with a price of 0.
            If IsNumeric(GI.objGoods.getYobi("ShippingPrice")) Then
                price = CInt(GI.objGoods.getYobi("ShippingPrice"))
            End If

            '商品IDの先頭が「4」で始まるものを書籍とします
            If price < 0 AndAlso GI.objGoods IsNot Nothing AndAlso GI.objGoods.ProductId IsNot Nothing AndAlso GI.objGoods.ProductId.Trim.StartsWith("4") = True Then
                price = SouryouBook
            End If

            ' With False, getShippingPriceByCategory matches only the exact names book, music, dvd
            ' or video. Any other name gives -1, and the chain continues.
            If price < 0 AndAlso GI.objGoods.getYobi("Category") IsNot Nothing Then
                price = getShippingPriceByCategory(GI.objGoods.getYobi("Category"), False)
            End If

            ' Bracketed format tags in the title mark books. Two patterns include a leading space,
            ' so those two match only when the tag follows a space.
            If price < 0 AndAlso
                    (GI.objGoods.Title.Contains("[古書]") Or
                     GI.objGoods.Title.Contains("[単行本]") Or
                     GI.objGoods.Title.Contains("[文庫]") Or
                     GI.objGoods.Title.Contains("[大型本]") Or
                     GI.objGoods.Title.Contains(" [単行本（ソフトカバー）]") Or
                     GI.objGoods.Title.Contains("[コミック]") Or
                     GI.objGoods.Title.Contains("[ハードカバー]") Or
                     GI.objGoods.Title.Contains(" [ペーパーバック]") Or
                     GI.objGoods.Title.Contains("[雑誌]") Or
                     GI.objGoods.Title.Contains("[ムック]")) Then
                '過去の書譜から書籍と判断
                price = SouryouBook
            End If

            ' Spaces are removed first, so a title such as "全10 巻セット" still matches "巻セット". Set
            ' and complete-series titles take the goods' own Haisouryou.
            Dim titleTemp As String = GI.objGoods.Title.Replace(" ", "")
            If price < 0 AndAlso titleTemp.Contains("[マーケットプレイスコミックセット]") Then
                price = GI.objGoods.Haisouryou
            ElseIf price < 0 AndAlso titleTemp.Contains("巻セット") Then
                price = GI.objGoods.Haisouryou
            ElseIf price < 0 AndAlso titleTemp.Contains("巻完結") Then
                price = GI.objGoods.Haisouryou
            End If


            ' With True, the other seller's category is matched by substring, and any purely
            ' numeric category ID counts as a book unless it is listed as an exception.
            If price < 0 AndAlso GI.GoodsOtherSeller.ProductCategoryId1 IsNot Nothing Then
                price = getShippingPriceByCategory(GI.GoodsOtherSeller.ProductCategoryId1, True)
            End If
            '---------------------
            'カテゴリから最も安い送料を探す
            '---------------------
            If price < 0 AndAlso GI.objGoods.isFindMyPrice Then
                ' The own listing's shipping price is the last value found from data. Otherwise a
                ' numeric stored ShippingPrice is used, and failing that the SouryouOther value
                ' from Parameters, not the shared field in this class.
                price = GI.objGoods.MyShippingPrice
            ElseIf price < 0 Then
                If GI.objGoods.getYobi("ShippingPrice") IsNot Nothing AndAlso IsNumeric(GI.objGoods.getYobi("ShippingPrice")) Then
                    price = CInt(GI.objGoods.getYobi("ShippingPrice"))
                Else
                    price = Parameters.SouryouOther
                End If
            End If
            Return price
        End If

        ' The non-MWS path maps the outline genre, case-insensitively, to the shared postage
        ' fields. Music is recognized only as "music_", with the underscore.
        If GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre.ToLower = "book" Then
            Return SouryouBook
        ElseIf GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre.ToLower = "music_" Then
            Return SouryouMusic
        ElseIf GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre.ToLower = "dvd" Then
            Return SouryouDVD
        ElseIf GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre.ToLower = "video" Then
            Return SouryouVideo
        Else
            Return Parameters.SouryouOther
        End If

    End Function

    Public Shared Function isMedia(GI As GoodsInfo) As Boolean

        ' Unlike getShippingPrice, this continues while price is zero or less. The goods count as
        ' media only when one of the three lookups yields a positive postage, for example a
        ' category of "dvd" giving SouryouDVD (350).
        Dim price As Integer = -1
        '商品IDの先頭が「4」で始まるものを書籍とします
        If GI.objGoods IsNot Nothing AndAlso GI.objGoods.ProductId IsNot Nothing AndAlso GI.objGoods.ProductId.Trim.StartsWith("4") = True Then
            price = SouryouBook
        End If

        If price <= 0 AndAlso GI.objGoods.getYobi("Category") IsNot Nothing Then
            price = getShippingPriceByCategory(GI.objGoods.getYobi("Category"), False)
        End If

        If price <= 0 AndAlso GI.GoodsOtherSeller.ProductCategoryId1 IsNot Nothing Then
            price = getShippingPriceByCategory(GI.GoodsOtherSeller.ProductCategoryId1, True)
        End If

        If price > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Function isBook(GI As GoodsInfo) As Boolean

        Dim price As String = Nothing

        ' The category comes from the goods' extra fields when it is non-blank, otherwise from the
        ' other seller's ProductCategoryId1. It stays Nothing if neither is available.
        If GI.objGoods IsNot Nothing AndAlso GI.objGoods.getYobi("Category") IsNot Nothing AndAlso GI.objGoods.getYobi("Category").Trim <> "" Then
            price = GI.objGoods.getYobi("Category")
        ElseIf GI.GoodsOtherSeller IsNot Nothing AndAlso GI.GoodsOtherSeller.ProductCategoryId1 IsNot Nothing Then
            price = GI.GoodsOtherSeller.ProductCategoryId1
        End If

        ' The name test needs "book_" with the underscore. A product ID starting with "4", or
        ' another seller's postage equal to SouryouBook, also counts as a book.
        If price IsNot Nothing AndAlso price.Trim.ToLower.Contains("book_") Then
            Return True
        ElseIf GI.objGoods IsNot Nothing AndAlso GI.objGoods.ProductId IsNot Nothing AndAlso GI.objGoods.ProductId.Trim.StartsWith("4") = True Then
            Return True
        ElseIf GI.GoodsOtherSeller IsNot Nothing AndAlso GI.GoodsOtherSeller.ShippingPrice > 0 AndAlso GI.GoodsOtherSeller.ShippingPrice = SouryouBook Then
            Return True
        Else
            ' This only sets the return value. Execution continues, so a numeric category can
            ' still be checked against the ID list below.
            isBook = False
        End If

        '本かどうかを判定する
        If IsNumeric(price) Then
            Select Case price
                Case 46435011, 46433011, 46437011, 10667181, 10667101, 46436011, 46629011, 46501011
                    Return True
                Case 896246
                    Return False
                Case 927714
                    Return False
                Case 382745011
                    Return False
                Case Else
                    Return False
            End Select
        End If
    End Function

    Public Shared Function getShippingPriceByCategory(Category As String, isProductCategoryId As Boolean) As Integer

        ' The ProductCategoryId mode first matches by substring, in the order book, music_, dvd,
        ' video_display. A purely numeric ID lands in the book case, so "12345" gives SouryouBook
        ' (257).
        If isProductCategoryId Then
            Dim result As Integer
            If Category.ToLower.Contains("book") Or IsNumeric(Category) Then
                result = SouryouBook
            ElseIf Category.ToLower.Contains("music_") Then
                result = SouryouMusic
            ElseIf Category.ToLower.Contains("dvd") Then
                result = SouryouDVD
            ElseIf Category.ToLower.Contains("video_display") Then
                result = SouryouVideo
            Else
                result = -1
            End If

            ' Numeric IDs are then overridden. "896246" becomes SouryouDVD, and the listed
            ' exclusion IDs become -1. The first Case has an empty body, so its IDs keep the book
            ' postage.
            If IsNumeric(Category) Then
                Select Case Category
                    Case 46435011, 46433011, 46437011, 10667181, 10667101, 46436011, 46629011
                    Case 896246
                        result = SouryouDVD
                    Case 927714, 927716, 927718, 927720, 927722
                        result = -1
                    Case 2134149051, 382745011, 382743011
                        result = -1
                    Case 927712, 689132
                        result = -1
                End Select
            End If
            Return result

        End If

        ' The goods-field mode needs an exact name, case-insensitively. "Book" gives SouryouBook,
        ' while "books" or "book_x" give -1.
        Select Case Category.ToLower
            Case "book"
                Return SouryouBook
            Case "music"
                Return SouryouMusic
            Case "dvd"
                Return SouryouDVD
            Case "video"
                Return SouryouVideo
            Case Else
                Return -1
        End Select
    End Function

    Public Shared Function getCategory(GI As GoodsInfo) As String
        ' Category starts as "" rather than Nothing, so the Contains calls below are safe when
        ' neither source supplies a value.
        Dim Category As String = ""

        If GI.objGoods IsNot Nothing AndAlso GI.objGoods.getYobi("Category") IsNot Nothing AndAlso GI.objGoods.getYobi("Category").Trim <> "" Then
            Category = GI.objGoods.getYobi("Category")
        ElseIf GI.GoodsOtherSeller IsNot Nothing AndAlso GI.GoodsOtherSeller.ProductCategoryId1 IsNot Nothing Then
            Category = GI.GoodsOtherSeller.ProductCategoryId1
        End If

        ' This local isBook hides the shared isBook function inside this method. Unlike that
        ' function, it matches "book" without the underscore.
        Dim isBook As Boolean
        If Category IsNot Nothing AndAlso Category.Trim.ToLower.Contains("book") Then
            isBook = True
        ElseIf GI.objGoods IsNot Nothing AndAlso GI.objGoods.ProductId IsNot Nothing AndAlso GI.objGoods.ProductId.Trim.StartsWith("4") = True Then
            isBook = True
        ElseIf GI.GoodsOtherSeller IsNot Nothing AndAlso GI.GoodsOtherSeller.ShippingPrice > 0 AndAlso GI.GoodsOtherSeller.ShippingPrice = SouryouBook Then
            isBook = True
        Else
            isBook = False
        End If

        '本かどうかを判定する
        If Category.ToLower.Contains("book") Then
            Return "book"
        ElseIf isBook = True Then                           '本だった場合
            Return "book"
        ElseIf Category.ToLower.Contains("music") Then
            Return "music"
        ElseIf Category.ToLower.Contains("dvd") Then
            Return "dvd"
        ElseIf Category.ToLower.Contains("video") Then
            Return "video"
        ElseIf Category.ToLower.Contains("toy") Then
            Return "toy"
        ElseIf Category.ToLower.Contains("hobby") Then
            Return "hobby"
        Else
            Return Category.ToLower.Trim
        End If

    End Function

    ''' <summary>
    ''' The outputs are ByRef and are left unchanged when a Used or Collectible item has a missing
    ''' or unknown subcondition. Callers therefore see whatever values they passed in.
    ''' </summary>
    Public Shared Sub getCondition(Condition As String, subCondition As String, ByRef ConditionAmazon As Integer, ByRef ConditionSymeren As Integer, ByRef UorC As Char)
        Try
            ' Condition is compared case-sensitively, while subCondition is lowercased. Any other
            ' condition, including "used" or Nothing, falls to the last branch and maps to
            ' 10/2/"R".
            If Condition = "Used" Then
                If subCondition IsNot Nothing Then
                    Select Case subCondition.ToLower
                        Case "mint", "likenew"
                            ConditionAmazon = 1
                            ' Used and Collectible share the same four Symeren grades (3 to 6).
                            ' Only the Amazon code and the UorC letter tell them apart.
                            ConditionSymeren = 3
                            UorC = "U"c
                        Case "verygood"
                            ConditionAmazon = 2
                            ConditionSymeren = 4
                            UorC = "U"c
                        Case "good"
                            ConditionAmazon = 3
                            ConditionSymeren = 5
                            UorC = "U"c
                        Case "acceptable"
                            ConditionAmazon = 4
                            ConditionSymeren = 6
                            UorC = "U"c
                    End Select
                End If
            ElseIf Condition = "Collectible" Then
                If subCondition IsNot Nothing Then
                    Select Case subCondition.ToLower
                        Case "mint", "likenew"
                            ConditionAmazon = 5
                            ConditionSymeren = 3
                            UorC = "C"c
                        Case "verygood"
                            ConditionAmazon = 6
                            ConditionSymeren = 4
                            UorC = "C"c
                        Case "good"
                            ConditionAmazon = 7
                            ConditionSymeren = 5
                            UorC = "C"c
                        Case "acceptable"
                            ConditionAmazon = 8
                            ConditionSymeren = 6
                            UorC = "C"c
                    End Select
                End If
            ElseIf Condition = "New" Then
                ConditionAmazon = 11
                ConditionSymeren = 1
                UorC = "N"c
            Else
                ConditionAmazon = 10
                ConditionSymeren = 2
                UorC = "R"c
            End If

        Catch ex As Exception
            ErrorLog(ex.ToString, False)
        End Try

    End Sub

    ''' <summary>
    ''' #1 : lowestOfferListing
    ''' #2 : competitivePricing
    ''' #3 : listMatchingProducts
    ''' #4 : getMatchingProductForId
    ''' </summary>
    ''' <param name="APINo"></param>
    ''' <remarks></remarks>
    Public Shared Sub WaitProductMWS(APINo As Integer)
        ' The wait is computed under MWSLock from the previous request time. The new time is
        ' stamped only after the sleep. An unknown APINo already throws inside getWaitTimeMWS.
        Thread.Sleep(getWaitTimeMWS(APINo))

        If APINo = 1 Then
            preLowestOfferListingRequestTime = Now
        ElseIf APINo = 2 Then
            preCompetitivePricingRequestTime = Now
        ElseIf APINo = 3 Then
            preListMatchingProductsRequestTime = Now
        ElseIf APINo = 4 Then
            preGetMatchingProductForIdRequestTime = Now
        Else
            Throw New ApplicationException("存在しないAPINoです。")
        End If

    End Sub

    ''' <summary>
    ''' Each API keeps a counter capped at MaxRequestQuota (20) and restores one unit per interval:
    ''' 2, 2, 5 and 1 seconds for APIs 1 to 4. A call waits only when the counter is full.
    ''' </summary>
    Private Shared Function getWaitTimeMWS(APINo As Integer) As Integer
        SyncLock MWSLock
            Dim elapsed As Integer

            If APINo = 1 Then
                ' Int floors the count of whole intervals. With the counter at 20 and 4500 ms
                ' elapsed, it drops by 2 to 18, the wait is 0, and the counter ends at 19.
                elapsed = CInt(Now.Subtract(preLowestOfferListingRequestTime).TotalMilliseconds)
                If elapsed > 2000 Then
                    nowLowestOfferListingQuota -= CInt(Int(elapsed / 2000))
                    If nowLowestOfferListingQuota < 0 Then
                        nowLowestOfferListingQuota = 0
                    End If
                End If
                Dim WaitTime As Integer
                If nowLowestOfferListingQuota < 20 Then
                    WaitTime = 0
                ElseIf elapsed > 2000 Then
                    WaitTime = 0
                Else
                    ' With a full counter and 500 ms since the last call, the wait is 1500 ms, so
                    ' requests are paced at one per interval.
                    WaitTime = 2000 - elapsed
                End If
                ' Every granted request adds one unit, and the counter never rises above 20.
                nowLowestOfferListingQuota += 1
                If nowLowestOfferListingQuota > 20 Then nowLowestOfferListingQuota = 20
                Return WaitTime

            ElseIf APINo = 2 Then
                elapsed = CInt(Now.Subtract(preCompetitivePricingRequestTime).TotalMilliseconds)
                If elapsed > 2000 Then
                    nowCompetitivePricingQuota -= CInt(Int(elapsed / 2000))
                    If nowCompetitivePricingQuota < 0 Then
                        nowCompetitivePricingQuota = 0
                    End If
                End If
                Dim WaitTime As Integer
                If nowCompetitivePricingQuota < 20 Then
                    WaitTime = 0
                ElseIf elapsed > 2000 Then
                    WaitTime = 0
                Else
                    WaitTime = 2000 - elapsed
                End If
                nowCompetitivePricingQuota += 1
                If nowCompetitivePricingQuota > 20 Then nowCompetitivePricingQuota = 20
                Return WaitTime

            ElseIf APINo = 3 Then
                elapsed = CInt(Now.Subtract(preListMatchingProductsRequestTime).TotalMilliseconds)
                If elapsed > 5000 Then
                    nowListMatchingProductsQuota -= CInt(Int(elapsed / 5000))
                    If nowListMatchingProductsQuota < 0 Then
                        nowListMatchingProductsQuota = 0
                    End If
                End If
                Dim WaitTime As Integer
                If nowListMatchingProductsQuota < 20 Then
                    WaitTime = 0
                ElseIf elapsed > 5000 Then
                    WaitTime = 0
                Else
                    WaitTime = 5000 - elapsed
                End If
                nowListMatchingProductsQuota += 1
                If nowListMatchingProductsQuota > 20 Then nowListMatchingProductsQuota = 20
                Return WaitTime


            ElseIf APINo = 4 Then

                elapsed = CInt(Now.Subtract(preGetMatchingProductForIdRequestTime).TotalMilliseconds)
                If elapsed > 1000 Then
                    nowGetMatchingProductForIdQuota -= CInt(Int(elapsed / 1000))
                    If nowGetMatchingProductForIdQuota < 0 Then
                        nowGetMatchingProductForIdQuota = 0
                    End If
                End If
                Dim WaitTime As Integer
                If nowGetMatchingProductForIdQuota < 20 Then
                    WaitTime = 0
                ElseIf elapsed > 1000 Then
                    WaitTime = 0
                Else
                    WaitTime = 1000 - elapsed
                End If
                nowGetMatchingProductForIdQuota += 1
                If nowGetMatchingProductForIdQuota > 20 Then nowGetMatchingProductForIdQuota = 20
                Return WaitTime

            Else
                Throw New ApplicationException("存在しないAPINoです。")
            End If

        End SyncLock

    End Function

    Public Shared Sub Throttled(APINo As Integer)
        ' After a throttled request, the counter is raised to full and the caller sleeps one
        ' interval. The time is stamped before the sleep, so the next wait calculation sees a
        ' whole interval already elapsed. Later calls are then paced.
        If APINo = 1 Then
            preLowestOfferListingRequestTime = Now
            System.Threading.Thread.Sleep(2000)
            If 20 > nowLowestOfferListingQuota Then nowLowestOfferListingQuota = 20
        ElseIf APINo = 2 Then
            preCompetitivePricingRequestTime = Now
            System.Threading.Thread.Sleep(2000)
            If 20 > nowCompetitivePricingQuota Then nowCompetitivePricingQuota = 20
        ElseIf APINo = 3 Then
            preListMatchingProductsRequestTime = Now
            System.Threading.Thread.Sleep(5000)
            If 20 > nowListMatchingProductsQuota Then nowListMatchingProductsQuota = 20
        ElseIf APINo = 4 Then
            preGetMatchingProductForIdRequestTime = Now
            System.Threading.Thread.Sleep(1000)
            If 20 > nowGetMatchingProductForIdQuota Then nowGetMatchingProductForIdQuota = 20
        End If
    End Sub

    ''' <summary>
    ''' 指定した日数分、FBA出荷の受注を行います。Excel出力は行いません。
    ''' </summary>
    ''' <param name="_Days">過去何日分を受注するか指定</param>
    ''' <returns>受注件数</returns>
    ''' <remarks></remarks>
    Public Shared Function getFBAOrder(_Days As Integer) As Integer
        ' The day count and counters go into shared fields for the worker thread. FBAOrdertotal
        ' and both flags are reset here, so each call starts fresh.
        RaiseEvent Message("FBA受注処理を開始しました。")

        'パラメータのコピー
        Days = _Days
        FBAOrdertotal = 0
        Dim minutes As Integer
        ' The Parameters value is the default. A positive shared FBAOrderTimeout overrides it, for
        ' example 45 instead of 30 minutes.
        minutes = Parameters.FBAOrderTimeout
        If FBAOrderTimeout > 0 Then minutes = FBAOrderTimeout
        isFinishGetOrder = False
        isGetOrderFBACancel = False
        Dim timeout As DateTime = Now.AddMinutes(minutes)

        Dim OrderGet As New Thread(AddressOf getOrder) 'スレッドの作成
        OrderGet.SetApartmentState(ApartmentState.STA)
        ErrorLog("getFBAOrder#OrderGet.Start() set TimeOut: " & minutes & ", Now: " & Now.ToString, True)
        OrderGet.Start()
        ' The calling thread polls every 100 ms, pumping messages, until the worker reports
        ' completion, the timeout passes, the worker exits, or isGetOrderFBACancel is set.
        Do While Not (isFinishGetOrder Or timeout < Now Or Not OrderGet.IsAlive Or isGetOrderFBACancel)
            Thread.Sleep(MaxFree100)
            Application.DoEvents()
        Loop
        ' The extra second lets a worker that has just set isFinishGetOrder finish exiting before
        ' the IsAlive check. Without it, the worker could be aborted.
        Thread.Sleep(1000)
        ErrorLog("getFBAOrder() end Loop. isFinishGetOrder:" & isFinishGetOrder.ToString, True)

        ' A worker still alive is aborted, and the pending report request is cancelled through
        ' SP-API or MWS depending on SpApiOAuthFlag. If it had finished but not exited, the error
        ' is the generic one.
        If OrderGet.IsAlive Then
            OrderGet.Abort()
            If SpApiOAuthFlag = True Then
                UtilAzure.ExcuteSpApiCancelReport()
            Else
                UtilAzure.ExcuteCancelReportMwsApi()
            End If
            ' Cancellation is checked before the timeout, so a cancelled run reports "キャンセルされました"
            ' even after the deadline.
            If isGetOrderFBACancel Then Throw New ApplicationException("キャンセルされました")
            If Now >= timeout Then
                'タイムアウト
                ErrorLog("getFBAOrder FBA受注タイムアウト Now: " & Now.ToString, True)
                Throw New ApplicationException("FBA受注タイムアウト")
            Else
                'その他のエラー
                Throw New ApplicationException("FBA受注エラー")
            End If
        End If

        'FBAの受注がなかった場合、"0"を返す
        If FBAOrdertotal > 0 Then
            RaiseEvent Message(FBAOrdertotal & "件受注しました(FBA)。")
        End If

        ErrorLog("getFBAOrder() end. FBAOrdertotal:" & FBAOrdertotal.ToString, True)
        ' The total is whatever the worker left in FBAOrdertotal, and it is 0 if no FBA orders
        ' were taken.
        Return FBAOrdertotal
    End Function

End Class
End Namespace
