Option Strict On
Imports System.Data.OleDb
Imports System.Globalization

Namespace Symeren
''' <summary>
''' The program's settings: one row per setting in the table [Parameters] ([Key], [Value], [A], [B], [C]),
''' keyed by the member name, its value in [A] (as the settings form's UpDateA writes it). Init() loads every row;
''' setting a member stores its row at once.
''' </summary>
Public Class Parameters

    Private Shared _AMP As Integer = 0
    Private Shared _AmazonCartPercent As Double = 0
    Private Shared _AmazonCartYen As Integer = 0
    Private Shared _AmazonIgnore As Integer = 0
    Private Shared _BoosterLevel As Integer = 0
    Private Shared _CategoryList As String = ""
    Private Shared _CheckID As String = ""
    Private Shared _Comment1 As String = ""
    Private Shared _Comment10 As String = ""
    Private Shared _Comment2 As String = ""
    Private Shared _Comment3 As String = ""
    Private Shared _Comment4 As String = ""
    Private Shared _Comment5 As String = ""
    Private Shared _Comment6 As String = ""
    Private Shared _Comment7 As String = ""
    Private Shared _Comment8 As String = ""
    Private Shared _Comment9 As String = ""
    Private Shared _DangerousFeed As Boolean = False
    Private Shared _DataGridFontSize As Integer = 0
    Private Shared _DeadlineMonthCompetitivePricing As Integer = 0
    Private Shared _ErrorID As String = ""
    Private Shared _ExcuteUploadFlag As String = ""
    Private Shared _FBACategoryList As String = ""
    Private Shared _FBAEndDate As Date = Nothing
    Private Shared _FBALowPrice As Integer = 0
    Private Shared _FBAOrderMailBody As String = ""
    Private Shared _FBAOrderMailTitle As String = ""
    Private Shared _FBAOrderTimeout As Integer = 0
    Private Shared _FBA_MWSUpdateTimeDataTorikomi As Date = Nothing
    Private Shared _FBA_MWSUpdateTimePriceChange As Date = Nothing
    Private Shared _FristID As String = ""
    Private Shared _HightEvaluationLimit As Integer = 0
    Private Shared _ImportBaseDate As String = ""
    Private Shared _Jinken As Integer = 0
    Private Shared _KaPercent As Double = 0
    Private Shared _KaYen As Integer = 0
    Private Shared _Keitai As Integer = 0
    Private Shared _Kompo As Integer = 0
    Private Shared _Kotu As Integer = 0
    Private Shared _LastCompDate As Date = Nothing
    Private Shared _LastOrderID As String = ""
    Private Shared _LastOrderTime As Date = Nothing
    Private Shared _LastReportID As Long = 0
    Private Shared _LowRatingLimit As Integer = 0
    Private Shared _MWSAuthToken As String = ""
    Private Shared _MarketPlacePrimeLowPrice As Integer = 0
    Private Shared _MarketPlacePrimeShipGroup As String = ""
    Private Shared _MonthlyReportFirstDay As Date = Nothing
    Private Shared _NetWorkFolder As String = ""
    Private Shared _NewCartPercent As Double = 0
    Private Shared _NewCartYen As Integer = 0
    Private Shared _NewCompare As Double = 0
    Private Shared _Nohinsho As String = ""
    Private Shared _NohinshoMarginLeft As Integer = 0
    Private Shared _NohinshoMarginTop As Integer = 0
    Private Shared _NohinshoSize As String = ""
    Private Shared _NohinshoType As String = ""
    Private Shared _NotFBAOnly As Integer = 0
    Private Shared _OrderMailTitle As String = ""
    Private Shared _PasswordID As String = ""
    Private Shared _PickingIndex As String = ""
    Private Shared _PickingTanaWidth As Integer = 0
    Private Shared _PopPort As Integer = -1
    Private Shared _PopUseSsl As Boolean = False
    Private Shared _PriceChangeBounds As String = ""
    Private Shared _QuatetiaMailAddress As String = ""
    Private Shared _QuatetiaMailPassword As String = ""
    Private Shared _QuatetiaMessageID As String = ""
    Private Shared _QuatetiaPopPort As Integer = 0
    Private Shared _QuatetiaPopServer As String = ""
    Private Shared _QuatetiaPopUseSsl As Boolean = False
    Private Shared _QuatetiaReceivedDate As Date = Nothing
    Private Shared _Ryosyusyo As String = ""
    Private Shared _SKUpost As String = ""
    Private Shared _SKUpre As String = ""
    Private Shared _SKUprefix As String = ""
    Private Shared _SKUprefixFBA As String = ""
    Private Shared _SaitekikaFbaUpdateFlag As Boolean = False
    Private Shared _SaitekikaKankaku As Integer = 0
    Private Shared _SellerID As String = ""
    Private Shared _SelvotroBounds As String = ""
    Private Shared _SelvotroComment As String = ""
    Private Shared _SelvotroFBAComment As String = ""
    Private Shared _SelvotroFBAHojoComment As String = ""
    Private Shared _SelvotroFBAJogenKakaku As String = ""
    Private Shared _SelvotroFBAKagenKakaku As String = ""
    Private Shared _SelvotroFBAKaigaiHassou As Integer = 0
    Private Shared _SelvotroFBAPointNum As String = ""
    Private Shared _SelvotroFBASiireKingaku As String = ""
    Private Shared _SelvotroHaisouryou As String = ""
    Private Shared _SelvotroHojoComment As String = ""
    Private Shared _SelvotroJogenKakaku As String = ""
    Private Shared _SelvotroKagenKakaku As String = ""
    Private Shared _SelvotroKaigaiHassou As Integer = 0
    Private Shared _SelvotroPointNum As String = ""
    Private Shared _SelvotroSGIs As String = ""
    Private Shared _SelvotroSaiyasuneRate As Double = 1
    Private Shared _SelvotroShipGroup As String = ""
    Private Shared _SelvotroSiireKingaku As String = ""
    Private Shared _SelvotroSinpinRate As Double = 1
    Private Shared _ShipCompany As String = ""
    Private Shared _ShipCompany2 As String = ""
    Private Shared _ShipCompany3 As String = ""
    Private Shared _ShipGroup As String = ""
    Private Shared _ShipMethod As String = ""
    Private Shared _ShipMethod2 As String = ""
    Private Shared _ShipMethod3 As String = ""
    Private Shared _ShippingMailTitle As String = ""
    Private Shared _SmtpUseSsl As Boolean = False
    Private Shared _Sonota As Integer = 0
    Private Shared _Souryou As Integer = 0
    Private Shared _SouryouBook As Integer = 257
    Private Shared _SouryouDVD As Integer = 350
    Private Shared _SouryouMusic As Integer = 350
    Private Shared _SouryouOther As Integer = 340
    Private Shared _SouryouVideo As Integer = 391
    Private Shared _SpApiOAuthFlag As Boolean = False
    Private Shared _SpApiRefreshToken As String = ""
    Private Shared _StartPGVersion As String = ""
    Private Shared _SupplierDeclaredDGHZRegulation As String = ""
    Private Shared _SyuppinLimit As String = ""
    Private Shared _SyuppinLimitList As String = ""
    Private Shared _SyuppinShipGroup As String = ""
    Private Shared _TeikiReport As Integer = 0
    Private Shared _TimeOut As Integer = 0
    Private Shared _Tool As Integer = 0
    Private Shared _UnderPriceSiire As Integer = 0
    Private Shared _UpConditionOnlyPercent As Integer = 0
    Private Shared _UsedCartPercent As Double = 0
    Private Shared _UsedCartYen As Integer = 0
    Private Shared _UserID As Integer = 0
    Private Shared _Version As String = ""
    Private Shared _bolA As Boolean = False
    Private Shared _bolB As Boolean = False
    Private Shared _bolBeforePOP As Boolean = False
    Private Shared _bolC As Boolean = False
    Private Shared _bolD As Boolean = False
    Private Shared _bolE As Boolean = False
    Private Shared _intB As Integer = 0
    Private Shared _intC As Integer = 0
    Private Shared _isAmazonCartPercent As Boolean = False
    Private Shared _isAmazonCartYen As Boolean = False
    Private Shared _isBigShop As Boolean = False
    Private Shared _isCartNotPriceChange As Boolean = False
    Private Shared _isDeliveryCompanyAdded As Boolean = False
    Private Shared _isDownConditionOnly As Boolean = False
    Private Shared _isFBALowPrice As Boolean = False
    Private Shared _isFBAOnly As Boolean = False
    Private Shared _isFBA_MWSUpdateClear As Boolean = False
    Private Shared _isHighUnderLimitNoIgnore As Boolean = False
    Private Shared _isHoboSinpinNotPriceChange As Boolean = False
    Private Shared _isKaYen As Boolean = False
    Private Shared _isLabelPhonePrint As Boolean = False
    Private Shared _isLowRating As Boolean = False
    Private Shared _isMWS As Boolean = False
    Private Shared _isMinumumCheckIntervalChanged As Boolean = False
    Private Shared _isNewCartPercent As Boolean = False
    Private Shared _isNewCartYen As Boolean = False
    Private Shared _isNotCOD As Boolean = False
    Private Shared _isNotCVS As Boolean = False
    Private Shared _isNotFBAOnly As Boolean = False
    Private Shared _isQuatetiaCsv As Boolean = False
    Private Shared _isRemoveUsed As Boolean = False
    Private Shared _isRyosyusyo As Boolean = False
    Private Shared _isSKUSort As Boolean = False
    Private Shared _isSPAPI As Boolean = False
    Private Shared _isSelvotroAutoTuika As Boolean = False
    Private Shared _isSelvotroZenkaku As Boolean = False
    Private Shared _isSinpinNotPriceChange As Boolean = False
    Private Shared _isSuspendedAdded As Boolean = False
    Private Shared _isTeikiReport As Boolean = False
    Private Shared _isTestNotPass As Boolean = False
    Private Shared _isUnderPriceSiire As Boolean = False
    Private Shared _isUpConditionOnly As Boolean = False
    Private Shared _isUsedCartPercent As Boolean = False
    Private Shared _isUsedCartYen As Boolean = False
    Private Shared _strA As String = ""
    Private Shared _strB As String = ""
    Private Shared _strC As String = ""
    Private Shared _strD As String = ""

    ''' <summary>Reads the table [Parameters] into the members and copies the shipping fees into UtilSymeren.</summary>
    Public Shared Sub Init()
        SetDefaults()
        Dim ds As DataSet = UtilSymeren.ReadDB("Select * From [Parameters]", "[Parameters]")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each row As DataRow In ds.Tables(0).Rows
                If IsDBNull(row("Key")) OrElse IsDBNull(row("A")) Then Continue For
                Load(CStr(row("Key")), CStr(row("A")))
            Next
        End If
        UtilSymeren.SouryouBook = _SouryouBook
        UtilSymeren.SouryouMusic = _SouryouMusic
        UtilSymeren.SouryouDVD = _SouryouDVD
        UtilSymeren.SouryouVideo = _SouryouVideo
        UtilSymeren.SouryouOther = _SouryouOther
        UtilSymeren.FBAOrderTimeout = _FBAOrderTimeout
    End Sub

    Private Shared Sub SetDefaults()
        _AMP = 0
        _AmazonCartPercent = 0
        _AmazonCartYen = 0
        _AmazonIgnore = 0
        _BoosterLevel = 0
        _CategoryList = ""
        _CheckID = ""
        _Comment1 = ""
        _Comment10 = ""
        _Comment2 = ""
        _Comment3 = ""
        _Comment4 = ""
        _Comment5 = ""
        _Comment6 = ""
        _Comment7 = ""
        _Comment8 = ""
        _Comment9 = ""
        _DangerousFeed = False
        _DataGridFontSize = 0
        _DeadlineMonthCompetitivePricing = 0
        _ErrorID = ""
        _ExcuteUploadFlag = ""
        _FBACategoryList = ""
        _FBAEndDate = Nothing
        _FBALowPrice = 0
        _FBAOrderMailBody = ""
        _FBAOrderMailTitle = ""
        _FBAOrderTimeout = 0
        _FBA_MWSUpdateTimeDataTorikomi = Nothing
        _FBA_MWSUpdateTimePriceChange = Nothing
        _FristID = ""
        _HightEvaluationLimit = 0
        _ImportBaseDate = ""
        _Jinken = 0
        _KaPercent = 0
        _KaYen = 0
        _Keitai = 0
        _Kompo = 0
        _Kotu = 0
        _LastCompDate = Nothing
        _LastOrderID = ""
        _LastOrderTime = Nothing
        _LastReportID = 0
        _LowRatingLimit = 0
        _MWSAuthToken = ""
        _MarketPlacePrimeLowPrice = 0
        _MarketPlacePrimeShipGroup = ""
        _MonthlyReportFirstDay = Nothing
        _NetWorkFolder = ""
        _NewCartPercent = 0
        _NewCartYen = 0
        _NewCompare = 0
        _Nohinsho = ""
        _NohinshoMarginLeft = 0
        _NohinshoMarginTop = 0
        _NohinshoSize = ""
        _NohinshoType = ""
        _NotFBAOnly = 0
        _OrderMailTitle = ""
        _PasswordID = ""
        _PickingIndex = ""
        _PickingTanaWidth = 0
        _PopPort = -1
        _PopUseSsl = False
        _PriceChangeBounds = ""
        _QuatetiaMailAddress = ""
        _QuatetiaMailPassword = ""
        _QuatetiaMessageID = ""
        _QuatetiaPopPort = 0
        _QuatetiaPopServer = ""
        _QuatetiaPopUseSsl = False
        _QuatetiaReceivedDate = Nothing
        _Ryosyusyo = ""
        _SKUpost = ""
        _SKUpre = ""
        _SKUprefix = ""
        _SKUprefixFBA = ""
        _SaitekikaFbaUpdateFlag = False
        _SaitekikaKankaku = 0
        _SellerID = ""
        _SelvotroBounds = ""
        _SelvotroComment = ""
        _SelvotroFBAComment = ""
        _SelvotroFBAHojoComment = ""
        _SelvotroFBAJogenKakaku = ""
        _SelvotroFBAKagenKakaku = ""
        _SelvotroFBAKaigaiHassou = 0
        _SelvotroFBAPointNum = ""
        _SelvotroFBASiireKingaku = ""
        _SelvotroHaisouryou = ""
        _SelvotroHojoComment = ""
        _SelvotroJogenKakaku = ""
        _SelvotroKagenKakaku = ""
        _SelvotroKaigaiHassou = 0
        _SelvotroPointNum = ""
        _SelvotroSGIs = ""
        _SelvotroSaiyasuneRate = 1
        _SelvotroShipGroup = ""
        _SelvotroSiireKingaku = ""
        _SelvotroSinpinRate = 1
        _ShipCompany = ""
        _ShipCompany2 = ""
        _ShipCompany3 = ""
        _ShipGroup = ""
        _ShipMethod = ""
        _ShipMethod2 = ""
        _ShipMethod3 = ""
        _ShippingMailTitle = ""
        _SmtpUseSsl = False
        _Sonota = 0
        _Souryou = 0
        _SouryouBook = 257
        _SouryouDVD = 350
        _SouryouMusic = 350
        _SouryouOther = 340
        _SouryouVideo = 391
        _SpApiOAuthFlag = False
        _SpApiRefreshToken = ""
        _StartPGVersion = ""
        _SupplierDeclaredDGHZRegulation = ""
        _SyuppinLimit = ""
        _SyuppinLimitList = ""
        _SyuppinShipGroup = ""
        _TeikiReport = 0
        _TimeOut = 0
        _Tool = 0
        _UnderPriceSiire = 0
        _UpConditionOnlyPercent = 0
        _UsedCartPercent = 0
        _UsedCartYen = 0
        _UserID = 0
        _Version = ""
        _bolA = False
        _bolB = False
        _bolBeforePOP = False
        _bolC = False
        _bolD = False
        _bolE = False
        _intB = 0
        _intC = 0
        _isAmazonCartPercent = False
        _isAmazonCartYen = False
        _isBigShop = False
        _isCartNotPriceChange = False
        _isDeliveryCompanyAdded = False
        _isDownConditionOnly = False
        _isFBALowPrice = False
        _isFBAOnly = False
        _isFBA_MWSUpdateClear = False
        _isHighUnderLimitNoIgnore = False
        _isHoboSinpinNotPriceChange = False
        _isKaYen = False
        _isLabelPhonePrint = False
        _isLowRating = False
        _isMWS = False
        _isMinumumCheckIntervalChanged = False
        _isNewCartPercent = False
        _isNewCartYen = False
        _isNotCOD = False
        _isNotCVS = False
        _isNotFBAOnly = False
        _isQuatetiaCsv = False
        _isRemoveUsed = False
        _isRyosyusyo = False
        _isSKUSort = False
        _isSPAPI = False
        _isSelvotroAutoTuika = False
        _isSelvotroZenkaku = False
        _isSinpinNotPriceChange = False
        _isSuspendedAdded = False
        _isTeikiReport = False
        _isTestNotPass = False
        _isUnderPriceSiire = False
        _isUpConditionOnly = False
        _isUsedCartPercent = False
        _isUsedCartYen = False
        _strA = ""
        _strB = ""
        _strC = ""
        _strD = ""
    End Sub

    Private Shared Sub Load(key As String, a As String)
        If a = "" Then Return
        Select Case key
            Case "AMP" : _AMP = ToInt(a, _AMP)
            Case "AmazonCartPercent" : _AmazonCartPercent = ToDbl(a, _AmazonCartPercent)
            Case "AmazonCartYen" : _AmazonCartYen = ToInt(a, _AmazonCartYen)
            Case "AmazonIgnore" : _AmazonIgnore = ToInt(a, _AmazonIgnore)
            Case "BoosterLevel" : _BoosterLevel = ToInt(a, _BoosterLevel)
            Case "CategoryList" : _CategoryList = ToStr(a, _CategoryList)
            Case "CheckID" : _CheckID = ToStr(a, _CheckID)
            Case "Comment1" : _Comment1 = ToStr(a, _Comment1)
            Case "Comment10" : _Comment10 = ToStr(a, _Comment10)
            Case "Comment2" : _Comment2 = ToStr(a, _Comment2)
            Case "Comment3" : _Comment3 = ToStr(a, _Comment3)
            Case "Comment4" : _Comment4 = ToStr(a, _Comment4)
            Case "Comment5" : _Comment5 = ToStr(a, _Comment5)
            Case "Comment6" : _Comment6 = ToStr(a, _Comment6)
            Case "Comment7" : _Comment7 = ToStr(a, _Comment7)
            Case "Comment8" : _Comment8 = ToStr(a, _Comment8)
            Case "Comment9" : _Comment9 = ToStr(a, _Comment9)
            Case "DangerousFeed" : _DangerousFeed = ToBool(a, _DangerousFeed)
            Case "DataGridFontSize" : _DataGridFontSize = ToInt(a, _DataGridFontSize)
            Case "DeadlineMonthCompetitivePricing" : _DeadlineMonthCompetitivePricing = ToInt(a, _DeadlineMonthCompetitivePricing)
            Case "ErrorID" : _ErrorID = ToStr(a, _ErrorID)
            Case "ExcuteUploadFlag" : _ExcuteUploadFlag = ToStr(a, _ExcuteUploadFlag)
            Case "FBACategoryList" : _FBACategoryList = ToStr(a, _FBACategoryList)
            Case "FBAEndDate" : _FBAEndDate = ToDate(a, _FBAEndDate)
            Case "FBALowPrice" : _FBALowPrice = ToInt(a, _FBALowPrice)
            Case "FBAOrderMailBody" : _FBAOrderMailBody = ToStr(a, _FBAOrderMailBody)
            Case "FBAOrderMailTitle" : _FBAOrderMailTitle = ToStr(a, _FBAOrderMailTitle)
            Case "FBAOrderTimeout" : _FBAOrderTimeout = ToInt(a, _FBAOrderTimeout)
            Case "FBA_MWSUpdateTimeDataTorikomi" : _FBA_MWSUpdateTimeDataTorikomi = ToDate(a, _FBA_MWSUpdateTimeDataTorikomi)
            Case "FBA_MWSUpdateTimePriceChange" : _FBA_MWSUpdateTimePriceChange = ToDate(a, _FBA_MWSUpdateTimePriceChange)
            Case "FristID" : _FristID = ToStr(a, _FristID)
            Case "HightEvaluationLimit" : _HightEvaluationLimit = ToInt(a, _HightEvaluationLimit)
            Case "ImportBaseDate" : _ImportBaseDate = ToStr(a, _ImportBaseDate)
            Case "Jinken" : _Jinken = ToInt(a, _Jinken)
            Case "KaPercent" : _KaPercent = ToDbl(a, _KaPercent)
            Case "KaYen" : _KaYen = ToInt(a, _KaYen)
            Case "Keitai" : _Keitai = ToInt(a, _Keitai)
            Case "Kompo" : _Kompo = ToInt(a, _Kompo)
            Case "Kotu" : _Kotu = ToInt(a, _Kotu)
            Case "LastCompDate" : _LastCompDate = ToDate(a, _LastCompDate)
            Case "LastOrderID" : _LastOrderID = ToStr(a, _LastOrderID)
            Case "LastOrderTime" : _LastOrderTime = ToDate(a, _LastOrderTime)
            Case "LastReportID" : _LastReportID = ToLng(a, _LastReportID)
            Case "LowRatingLimit" : _LowRatingLimit = ToInt(a, _LowRatingLimit)
            Case "MWSAuthToken" : _MWSAuthToken = ToStr(a, _MWSAuthToken)
            Case "MarketPlacePrimeLowPrice" : _MarketPlacePrimeLowPrice = ToInt(a, _MarketPlacePrimeLowPrice)
            Case "MarketPlacePrimeShipGroup" : _MarketPlacePrimeShipGroup = ToStr(a, _MarketPlacePrimeShipGroup)
            Case "MonthlyReportFirstDay" : _MonthlyReportFirstDay = ToDate(a, _MonthlyReportFirstDay)
            Case "NetWorkFolder" : _NetWorkFolder = ToStr(a, _NetWorkFolder)
            Case "NewCartPercent" : _NewCartPercent = ToDbl(a, _NewCartPercent)
            Case "NewCartYen" : _NewCartYen = ToInt(a, _NewCartYen)
            Case "NewCompare" : _NewCompare = ToDbl(a, _NewCompare)
            Case "Nohinsho" : _Nohinsho = ToStr(a, _Nohinsho)
            Case "NohinshoMarginLeft" : _NohinshoMarginLeft = ToInt(a, _NohinshoMarginLeft)
            Case "NohinshoMarginTop" : _NohinshoMarginTop = ToInt(a, _NohinshoMarginTop)
            Case "NohinshoSize" : _NohinshoSize = ToStr(a, _NohinshoSize)
            Case "NohinshoType" : _NohinshoType = ToStr(a, _NohinshoType)
            Case "NotFBAOnly" : _NotFBAOnly = ToInt(a, _NotFBAOnly)
            Case "OrderMailTitle" : _OrderMailTitle = ToStr(a, _OrderMailTitle)
            Case "PasswordID" : _PasswordID = ToStr(a, _PasswordID)
            Case "PickingIndex" : _PickingIndex = ToStr(a, _PickingIndex)
            Case "PickingTanaWidth" : _PickingTanaWidth = ToInt(a, _PickingTanaWidth)
            Case "PopPort" : _PopPort = ToInt(a, _PopPort)
            Case "PopUseSsl" : _PopUseSsl = ToBool(a, _PopUseSsl)
            Case "PriceChangeBounds" : _PriceChangeBounds = ToStr(a, _PriceChangeBounds)
            Case "QuatetiaMailAddress" : _QuatetiaMailAddress = ToStr(a, _QuatetiaMailAddress)
            Case "QuatetiaMailPassword" : _QuatetiaMailPassword = ToStr(a, _QuatetiaMailPassword)
            Case "QuatetiaMessageID" : _QuatetiaMessageID = ToStr(a, _QuatetiaMessageID)
            Case "QuatetiaPopPort" : _QuatetiaPopPort = ToInt(a, _QuatetiaPopPort)
            Case "QuatetiaPopServer" : _QuatetiaPopServer = ToStr(a, _QuatetiaPopServer)
            Case "QuatetiaPopUseSsl" : _QuatetiaPopUseSsl = ToBool(a, _QuatetiaPopUseSsl)
            Case "QuatetiaReceivedDate" : _QuatetiaReceivedDate = ToDate(a, _QuatetiaReceivedDate)
            Case "Ryosyusyo" : _Ryosyusyo = ToStr(a, _Ryosyusyo)
            Case "SKUpost" : _SKUpost = ToStr(a, _SKUpost)
            Case "SKUpre" : _SKUpre = ToStr(a, _SKUpre)
            Case "SKUprefix" : _SKUprefix = ToStr(a, _SKUprefix)
            Case "SKUprefixFBA" : _SKUprefixFBA = ToStr(a, _SKUprefixFBA)
            Case "SaitekikaFbaUpdateFlag" : _SaitekikaFbaUpdateFlag = ToBool(a, _SaitekikaFbaUpdateFlag)
            Case "SaitekikaKankaku" : _SaitekikaKankaku = ToInt(a, _SaitekikaKankaku)
            Case "SellerID" : _SellerID = ToStr(a, _SellerID)
            Case "SelvotroBounds" : _SelvotroBounds = ToStr(a, _SelvotroBounds)
            Case "SelvotroComment" : _SelvotroComment = ToStr(a, _SelvotroComment)
            Case "SelvotroFBAComment" : _SelvotroFBAComment = ToStr(a, _SelvotroFBAComment)
            Case "SelvotroFBAHojoComment" : _SelvotroFBAHojoComment = ToStr(a, _SelvotroFBAHojoComment)
            Case "SelvotroFBAJogenKakaku" : _SelvotroFBAJogenKakaku = ToStr(a, _SelvotroFBAJogenKakaku)
            Case "SelvotroFBAKagenKakaku" : _SelvotroFBAKagenKakaku = ToStr(a, _SelvotroFBAKagenKakaku)
            Case "SelvotroFBAKaigaiHassou" : _SelvotroFBAKaigaiHassou = ToInt(a, _SelvotroFBAKaigaiHassou)
            Case "SelvotroFBAPointNum" : _SelvotroFBAPointNum = ToStr(a, _SelvotroFBAPointNum)
            Case "SelvotroFBASiireKingaku" : _SelvotroFBASiireKingaku = ToStr(a, _SelvotroFBASiireKingaku)
            Case "SelvotroHaisouryou" : _SelvotroHaisouryou = ToStr(a, _SelvotroHaisouryou)
            Case "SelvotroHojoComment" : _SelvotroHojoComment = ToStr(a, _SelvotroHojoComment)
            Case "SelvotroJogenKakaku" : _SelvotroJogenKakaku = ToStr(a, _SelvotroJogenKakaku)
            Case "SelvotroKagenKakaku" : _SelvotroKagenKakaku = ToStr(a, _SelvotroKagenKakaku)
            Case "SelvotroKaigaiHassou" : _SelvotroKaigaiHassou = ToInt(a, _SelvotroKaigaiHassou)
            Case "SelvotroPointNum" : _SelvotroPointNum = ToStr(a, _SelvotroPointNum)
            Case "SelvotroSGIs" : _SelvotroSGIs = ToStr(a, _SelvotroSGIs)
            Case "SelvotroSaiyasuneRate" : _SelvotroSaiyasuneRate = ToDbl(a, _SelvotroSaiyasuneRate)
            Case "SelvotroShipGroup" : _SelvotroShipGroup = ToStr(a, _SelvotroShipGroup)
            Case "SelvotroSiireKingaku" : _SelvotroSiireKingaku = ToStr(a, _SelvotroSiireKingaku)
            Case "SelvotroSinpinRate" : _SelvotroSinpinRate = ToDbl(a, _SelvotroSinpinRate)
            Case "ShipCompany" : _ShipCompany = ToStr(a, _ShipCompany)
            Case "ShipCompany2" : _ShipCompany2 = ToStr(a, _ShipCompany2)
            Case "ShipCompany3" : _ShipCompany3 = ToStr(a, _ShipCompany3)
            Case "ShipGroup" : _ShipGroup = ToStr(a, _ShipGroup)
            Case "ShipMethod" : _ShipMethod = ToStr(a, _ShipMethod)
            Case "ShipMethod2" : _ShipMethod2 = ToStr(a, _ShipMethod2)
            Case "ShipMethod3" : _ShipMethod3 = ToStr(a, _ShipMethod3)
            Case "ShippingMailTitle" : _ShippingMailTitle = ToStr(a, _ShippingMailTitle)
            Case "SmtpUseSsl" : _SmtpUseSsl = ToBool(a, _SmtpUseSsl)
            Case "Sonota" : _Sonota = ToInt(a, _Sonota)
            Case "Souryou" : _Souryou = ToInt(a, _Souryou)
            Case "SouryouBook" : _SouryouBook = ToInt(a, _SouryouBook)
            Case "SouryouDVD" : _SouryouDVD = ToInt(a, _SouryouDVD)
            Case "SouryouMusic" : _SouryouMusic = ToInt(a, _SouryouMusic)
            Case "SouryouOther" : _SouryouOther = ToInt(a, _SouryouOther)
            Case "SouryouVideo" : _SouryouVideo = ToInt(a, _SouryouVideo)
            Case "SpApiOAuthFlag" : _SpApiOAuthFlag = ToBool(a, _SpApiOAuthFlag)
            Case "SpApiRefreshToken" : _SpApiRefreshToken = ToStr(a, _SpApiRefreshToken)
            Case "StartPGVersion" : _StartPGVersion = ToStr(a, _StartPGVersion)
            Case "SupplierDeclaredDGHZRegulation" : _SupplierDeclaredDGHZRegulation = ToStr(a, _SupplierDeclaredDGHZRegulation)
            Case "SyuppinLimit" : _SyuppinLimit = ToStr(a, _SyuppinLimit)
            Case "SyuppinLimitList" : _SyuppinLimitList = ToStr(a, _SyuppinLimitList)
            Case "SyuppinShipGroup" : _SyuppinShipGroup = ToStr(a, _SyuppinShipGroup)
            Case "TeikiReport" : _TeikiReport = ToInt(a, _TeikiReport)
            Case "TimeOut" : _TimeOut = ToInt(a, _TimeOut)
            Case "Tool" : _Tool = ToInt(a, _Tool)
            Case "UnderPriceSiire" : _UnderPriceSiire = ToInt(a, _UnderPriceSiire)
            Case "UpConditionOnlyPercent" : _UpConditionOnlyPercent = ToInt(a, _UpConditionOnlyPercent)
            Case "UsedCartPercent" : _UsedCartPercent = ToDbl(a, _UsedCartPercent)
            Case "UsedCartYen" : _UsedCartYen = ToInt(a, _UsedCartYen)
            Case "UserID" : _UserID = ToInt(a, _UserID)
            Case "Version" : _Version = ToStr(a, _Version)
            Case "bolA" : _bolA = ToBool(a, _bolA)
            Case "bolB" : _bolB = ToBool(a, _bolB)
            Case "bolBeforePOP" : _bolBeforePOP = ToBool(a, _bolBeforePOP)
            Case "bolC" : _bolC = ToBool(a, _bolC)
            Case "bolD" : _bolD = ToBool(a, _bolD)
            Case "bolE" : _bolE = ToBool(a, _bolE)
            Case "intB" : _intB = ToInt(a, _intB)
            Case "intC" : _intC = ToInt(a, _intC)
            Case "isAmazonCartPercent" : _isAmazonCartPercent = ToBool(a, _isAmazonCartPercent)
            Case "isAmazonCartYen" : _isAmazonCartYen = ToBool(a, _isAmazonCartYen)
            Case "isBigShop" : _isBigShop = ToBool(a, _isBigShop)
            Case "isCartNotPriceChange" : _isCartNotPriceChange = ToBool(a, _isCartNotPriceChange)
            Case "isDeliveryCompanyAdded" : _isDeliveryCompanyAdded = ToBool(a, _isDeliveryCompanyAdded)
            Case "isDownConditionOnly" : _isDownConditionOnly = ToBool(a, _isDownConditionOnly)
            Case "isFBALowPrice" : _isFBALowPrice = ToBool(a, _isFBALowPrice)
            Case "isFBAOnly" : _isFBAOnly = ToBool(a, _isFBAOnly)
            Case "isFBA_MWSUpdateClear" : _isFBA_MWSUpdateClear = ToBool(a, _isFBA_MWSUpdateClear)
            Case "isHighUnderLimitNoIgnore" : _isHighUnderLimitNoIgnore = ToBool(a, _isHighUnderLimitNoIgnore)
            Case "isHoboSinpinNotPriceChange" : _isHoboSinpinNotPriceChange = ToBool(a, _isHoboSinpinNotPriceChange)
            Case "isKaYen" : _isKaYen = ToBool(a, _isKaYen)
            Case "isLabelPhonePrint" : _isLabelPhonePrint = ToBool(a, _isLabelPhonePrint)
            Case "isLowRating" : _isLowRating = ToBool(a, _isLowRating)
            Case "isMWS" : _isMWS = ToBool(a, _isMWS)
            Case "isMinumumCheckIntervalChanged" : _isMinumumCheckIntervalChanged = ToBool(a, _isMinumumCheckIntervalChanged)
            Case "isNewCartPercent" : _isNewCartPercent = ToBool(a, _isNewCartPercent)
            Case "isNewCartYen" : _isNewCartYen = ToBool(a, _isNewCartYen)
            Case "isNotCOD" : _isNotCOD = ToBool(a, _isNotCOD)
            Case "isNotCVS" : _isNotCVS = ToBool(a, _isNotCVS)
            Case "isNotFBAOnly" : _isNotFBAOnly = ToBool(a, _isNotFBAOnly)
            Case "isQuatetiaCsv" : _isQuatetiaCsv = ToBool(a, _isQuatetiaCsv)
            Case "isRemoveUsed" : _isRemoveUsed = ToBool(a, _isRemoveUsed)
            Case "isRyosyusyo" : _isRyosyusyo = ToBool(a, _isRyosyusyo)
            Case "isSKUSort" : _isSKUSort = ToBool(a, _isSKUSort)
            Case "isSPAPI" : _isSPAPI = ToBool(a, _isSPAPI)
            Case "isSelvotroAutoTuika" : _isSelvotroAutoTuika = ToBool(a, _isSelvotroAutoTuika)
            Case "isSelvotroZenkaku" : _isSelvotroZenkaku = ToBool(a, _isSelvotroZenkaku)
            Case "isSinpinNotPriceChange" : _isSinpinNotPriceChange = ToBool(a, _isSinpinNotPriceChange)
            Case "isSuspendedAdded" : _isSuspendedAdded = ToBool(a, _isSuspendedAdded)
            Case "isTeikiReport" : _isTeikiReport = ToBool(a, _isTeikiReport)
            Case "isTestNotPass" : _isTestNotPass = ToBool(a, _isTestNotPass)
            Case "isUnderPriceSiire" : _isUnderPriceSiire = ToBool(a, _isUnderPriceSiire)
            Case "isUpConditionOnly" : _isUpConditionOnly = ToBool(a, _isUpConditionOnly)
            Case "isUsedCartPercent" : _isUsedCartPercent = ToBool(a, _isUsedCartPercent)
            Case "isUsedCartYen" : _isUsedCartYen = ToBool(a, _isUsedCartYen)
            Case "strA" : _strA = ToStr(a, _strA)
            Case "strB" : _strB = ToStr(a, _strB)
            Case "strC" : _strC = ToStr(a, _strC)
            Case "strD" : _strD = ToStr(a, _strD)
        End Select
    End Sub

    Private Shared Function ToStr(a As String, old As String) As String
        Return a
    End Function
    Private Shared Function ToInt(a As String, old As Integer) As Integer
        Dim v As Double
        If Double.TryParse(a, NumberStyles.Any, CultureInfo.InvariantCulture, v) Then Return CInt(v)
        Return old
    End Function
    Private Shared Function ToLng(a As String, old As Long) As Long
        Dim v As Long
        If Long.TryParse(a, NumberStyles.Any, CultureInfo.InvariantCulture, v) Then Return v
        Return old
    End Function
    Private Shared Function ToDbl(a As String, old As Double) As Double
        Dim v As Double
        If Double.TryParse(a, NumberStyles.Any, CultureInfo.InvariantCulture, v) Then Return v
        Return old
    End Function
    Private Shared Function ToBool(a As String, old As Boolean) As Boolean
        Dim v As Boolean
        If Boolean.TryParse(a, v) Then Return v
        Dim n As Double
        If Double.TryParse(a, n) Then Return n <> 0
        Return old
    End Function
    Private Shared Function ToDate(a As String, old As Date) As Date
        Dim v As Date
        If Date.TryParseExact(a, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, v) Then Return v
        If Date.TryParse(a, v) Then Return v
        Return old
    End Function

    Private Const DateFormat As String = "yyyy/MM/dd HH:mm:ss"

    ' Writes one setting into column [A] of its row, adding the row when it is not there yet.
    Private Shared Sub Save(key As String, value As Object)
        Dim text As String
        If TypeOf value Is Date Then
            text = DirectCast(value, Date).ToString(DateFormat, CultureInfo.InvariantCulture)
        Else
            text = Convert.ToString(value, CultureInfo.InvariantCulture)
        End If
        Try
            SyncLock UtilSymeren.objLock
                Dim con As OleDbConnection = UtilSymeren.myConnection
                Dim wasOpen As Boolean = con.State = ConnectionState.Open
                If Not wasOpen Then con.Open()
                Try
                    Using cmd As New OleDbCommand("UPDATE [Parameters] SET [A] = ? WHERE [Key] = ?", con)
                        cmd.Parameters.AddWithValue("A", text)
                        cmd.Parameters.AddWithValue("Key", key)
                        If cmd.ExecuteNonQuery() = 0 Then
                            cmd.CommandText = "INSERT INTO [Parameters] ([Key], [Value], [A], [B], [C]) VALUES (?, '', ?, '', '')"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("Key", key)
                            cmd.Parameters.AddWithValue("A", text)
                            cmd.ExecuteNonQuery()
                        End If
                    End Using
                Finally
                    If Not wasOpen Then con.Close()
                End Try
            End SyncLock
        Catch ex As Exception
            UtilSymeren.ErrorLog("設定の保存に失敗しました。[" & key & "] " & ex.Message, False)
        End Try
    End Sub

    Public Shared Property AMP As Integer
        Get
            Return _AMP
        End Get
        Set(value As Integer)
            _AMP = value
            Save("AMP", value)
        End Set
    End Property
    Public Shared Property AmazonCartPercent As Double
        Get
            Return _AmazonCartPercent
        End Get
        Set(value As Double)
            _AmazonCartPercent = value
            Save("AmazonCartPercent", value)
        End Set
    End Property
    Public Shared Property AmazonCartYen As Integer
        Get
            Return _AmazonCartYen
        End Get
        Set(value As Integer)
            _AmazonCartYen = value
            Save("AmazonCartYen", value)
        End Set
    End Property
    Public Shared Property AmazonIgnore As Integer
        Get
            Return _AmazonIgnore
        End Get
        Set(value As Integer)
            _AmazonIgnore = value
            Save("AmazonIgnore", value)
        End Set
    End Property
    Public Shared Property BoosterLevel As Integer
        Get
            Return _BoosterLevel
        End Get
        Set(value As Integer)
            _BoosterLevel = value
            Save("BoosterLevel", value)
        End Set
    End Property
    Public Shared Property CategoryList As String
        Get
            Return _CategoryList
        End Get
        Set(value As String)
            _CategoryList = value
            Save("CategoryList", value)
        End Set
    End Property
    Public Shared Property CheckID As String
        Get
            Return _CheckID
        End Get
        Set(value As String)
            _CheckID = value
            Save("CheckID", value)
        End Set
    End Property
    Public Shared Property Comment1 As String
        Get
            Return _Comment1
        End Get
        Set(value As String)
            _Comment1 = value
            Save("Comment1", value)
        End Set
    End Property
    Public Shared Property Comment10 As String
        Get
            Return _Comment10
        End Get
        Set(value As String)
            _Comment10 = value
            Save("Comment10", value)
        End Set
    End Property
    Public Shared Property Comment2 As String
        Get
            Return _Comment2
        End Get
        Set(value As String)
            _Comment2 = value
            Save("Comment2", value)
        End Set
    End Property
    Public Shared Property Comment3 As String
        Get
            Return _Comment3
        End Get
        Set(value As String)
            _Comment3 = value
            Save("Comment3", value)
        End Set
    End Property
    Public Shared Property Comment4 As String
        Get
            Return _Comment4
        End Get
        Set(value As String)
            _Comment4 = value
            Save("Comment4", value)
        End Set
    End Property
    Public Shared Property Comment5 As String
        Get
            Return _Comment5
        End Get
        Set(value As String)
            _Comment5 = value
            Save("Comment5", value)
        End Set
    End Property
    Public Shared Property Comment6 As String
        Get
            Return _Comment6
        End Get
        Set(value As String)
            _Comment6 = value
            Save("Comment6", value)
        End Set
    End Property
    Public Shared Property Comment7 As String
        Get
            Return _Comment7
        End Get
        Set(value As String)
            _Comment7 = value
            Save("Comment7", value)
        End Set
    End Property
    Public Shared Property Comment8 As String
        Get
            Return _Comment8
        End Get
        Set(value As String)
            _Comment8 = value
            Save("Comment8", value)
        End Set
    End Property
    Public Shared Property Comment9 As String
        Get
            Return _Comment9
        End Get
        Set(value As String)
            _Comment9 = value
            Save("Comment9", value)
        End Set
    End Property
    Public Shared Property DangerousFeed As Boolean
        Get
            Return _DangerousFeed
        End Get
        Set(value As Boolean)
            _DangerousFeed = value
            Save("DangerousFeed", value)
        End Set
    End Property
    Public Shared Property DataGridFontSize As Integer
        Get
            Return _DataGridFontSize
        End Get
        Set(value As Integer)
            _DataGridFontSize = value
            Save("DataGridFontSize", value)
        End Set
    End Property
    Public Shared Property DeadlineMonthCompetitivePricing As Integer
        Get
            Return _DeadlineMonthCompetitivePricing
        End Get
        Set(value As Integer)
            _DeadlineMonthCompetitivePricing = value
            Save("DeadlineMonthCompetitivePricing", value)
        End Set
    End Property
    Public Shared Property ErrorID As String
        Get
            Return _ErrorID
        End Get
        Set(value As String)
            _ErrorID = value
            Save("ErrorID", value)
        End Set
    End Property
    Public Shared Property ExcuteUploadFlag As String
        Get
            Return _ExcuteUploadFlag
        End Get
        Set(value As String)
            _ExcuteUploadFlag = value
            Save("ExcuteUploadFlag", value)
        End Set
    End Property
    Public Shared Property FBACategoryList As String
        Get
            Return _FBACategoryList
        End Get
        Set(value As String)
            _FBACategoryList = value
            Save("FBACategoryList", value)
        End Set
    End Property
    Public Shared Property FBAEndDate As Date
        Get
            Return _FBAEndDate
        End Get
        Set(value As Date)
            _FBAEndDate = value
            Save("FBAEndDate", value)
        End Set
    End Property
    Public Shared Property FBALowPrice As Integer
        Get
            Return _FBALowPrice
        End Get
        Set(value As Integer)
            _FBALowPrice = value
            Save("FBALowPrice", value)
        End Set
    End Property
    Public Shared Property FBAOrderMailBody As String
        Get
            Return _FBAOrderMailBody
        End Get
        Set(value As String)
            _FBAOrderMailBody = value
            Save("FBAOrderMailBody", value)
        End Set
    End Property
    Public Shared Property FBAOrderMailTitle As String
        Get
            Return _FBAOrderMailTitle
        End Get
        Set(value As String)
            _FBAOrderMailTitle = value
            Save("FBAOrderMailTitle", value)
        End Set
    End Property
    Public Shared Property FBAOrderTimeout As Integer
        Get
            Return _FBAOrderTimeout
        End Get
        Set(value As Integer)
            _FBAOrderTimeout = value
            Save("FBAOrderTimeout", value)
        End Set
    End Property
    Public Shared Property FBA_MWSUpdateTimeDataTorikomi As Date
        Get
            Return _FBA_MWSUpdateTimeDataTorikomi
        End Get
        Set(value As Date)
            _FBA_MWSUpdateTimeDataTorikomi = value
            Save("FBA_MWSUpdateTimeDataTorikomi", value)
        End Set
    End Property
    Public Shared Property FBA_MWSUpdateTimePriceChange As Date
        Get
            Return _FBA_MWSUpdateTimePriceChange
        End Get
        Set(value As Date)
            _FBA_MWSUpdateTimePriceChange = value
            Save("FBA_MWSUpdateTimePriceChange", value)
        End Set
    End Property
    Public Shared Property FristID As String
        Get
            Return _FristID
        End Get
        Set(value As String)
            _FristID = value
            Save("FristID", value)
        End Set
    End Property
    Public Shared Property HightEvaluationLimit As Integer
        Get
            Return _HightEvaluationLimit
        End Get
        Set(value As Integer)
            _HightEvaluationLimit = value
            Save("HightEvaluationLimit", value)
        End Set
    End Property
    Public Shared Property ImportBaseDate As String
        Get
            Return _ImportBaseDate
        End Get
        Set(value As String)
            _ImportBaseDate = value
            Save("ImportBaseDate", value)
        End Set
    End Property
    Public Shared Property Jinken As Integer
        Get
            Return _Jinken
        End Get
        Set(value As Integer)
            _Jinken = value
            Save("Jinken", value)
        End Set
    End Property
    Public Shared Property KaPercent As Double
        Get
            Return _KaPercent
        End Get
        Set(value As Double)
            _KaPercent = value
            Save("KaPercent", value)
        End Set
    End Property
    Public Shared Property KaYen As Integer
        Get
            Return _KaYen
        End Get
        Set(value As Integer)
            _KaYen = value
            Save("KaYen", value)
        End Set
    End Property
    Public Shared Property Keitai As Integer
        Get
            Return _Keitai
        End Get
        Set(value As Integer)
            _Keitai = value
            Save("Keitai", value)
        End Set
    End Property
    Public Shared Property Kompo As Integer
        Get
            Return _Kompo
        End Get
        Set(value As Integer)
            _Kompo = value
            Save("Kompo", value)
        End Set
    End Property
    Public Shared Property Kotu As Integer
        Get
            Return _Kotu
        End Get
        Set(value As Integer)
            _Kotu = value
            Save("Kotu", value)
        End Set
    End Property
    Public Shared Property LastCompDate As Date
        Get
            Return _LastCompDate
        End Get
        Set(value As Date)
            _LastCompDate = value
            Save("LastCompDate", value)
        End Set
    End Property
    Public Shared Property LastOrderID As String
        Get
            Return _LastOrderID
        End Get
        Set(value As String)
            _LastOrderID = value
            Save("LastOrderID", value)
        End Set
    End Property
    Public Shared Property LastOrderTime As Date
        Get
            Return _LastOrderTime
        End Get
        Set(value As Date)
            _LastOrderTime = value
            Save("LastOrderTime", value)
        End Set
    End Property
    Public Shared Property LastReportID As Long
        Get
            Return _LastReportID
        End Get
        Set(value As Long)
            _LastReportID = value
            Save("LastReportID", value)
        End Set
    End Property
    Public Shared Property LowRatingLimit As Integer
        Get
            Return _LowRatingLimit
        End Get
        Set(value As Integer)
            _LowRatingLimit = value
            Save("LowRatingLimit", value)
        End Set
    End Property
    Public Shared Property MWSAuthToken As String
        Get
            Return _MWSAuthToken
        End Get
        Set(value As String)
            _MWSAuthToken = value
            Save("MWSAuthToken", value)
        End Set
    End Property
    Public Shared Property MarketPlacePrimeLowPrice As Integer
        Get
            Return _MarketPlacePrimeLowPrice
        End Get
        Set(value As Integer)
            _MarketPlacePrimeLowPrice = value
            Save("MarketPlacePrimeLowPrice", value)
        End Set
    End Property
    Public Shared Property MarketPlacePrimeShipGroup As String
        Get
            Return _MarketPlacePrimeShipGroup
        End Get
        Set(value As String)
            _MarketPlacePrimeShipGroup = value
            Save("MarketPlacePrimeShipGroup", value)
        End Set
    End Property
    Public Shared Property MonthlyReportFirstDay As Date
        Get
            Return _MonthlyReportFirstDay
        End Get
        Set(value As Date)
            _MonthlyReportFirstDay = value
            Save("MonthlyReportFirstDay", value)
        End Set
    End Property
    Public Shared Property NetWorkFolder As String
        Get
            Return _NetWorkFolder
        End Get
        Set(value As String)
            _NetWorkFolder = value
            Save("NetWorkFolder", value)
        End Set
    End Property
    Public Shared Property NewCartPercent As Double
        Get
            Return _NewCartPercent
        End Get
        Set(value As Double)
            _NewCartPercent = value
            Save("NewCartPercent", value)
        End Set
    End Property
    Public Shared Property NewCartYen As Integer
        Get
            Return _NewCartYen
        End Get
        Set(value As Integer)
            _NewCartYen = value
            Save("NewCartYen", value)
        End Set
    End Property
    Public Shared Property NewCompare As Double
        Get
            Return _NewCompare
        End Get
        Set(value As Double)
            _NewCompare = value
            Save("NewCompare", value)
        End Set
    End Property
    Public Shared Property Nohinsho As String
        Get
            Return _Nohinsho
        End Get
        Set(value As String)
            _Nohinsho = value
            Save("Nohinsho", value)
        End Set
    End Property
    Public Shared Property NohinshoMarginLeft As Integer
        Get
            Return _NohinshoMarginLeft
        End Get
        Set(value As Integer)
            _NohinshoMarginLeft = value
            Save("NohinshoMarginLeft", value)
        End Set
    End Property
    Public Shared Property NohinshoMarginTop As Integer
        Get
            Return _NohinshoMarginTop
        End Get
        Set(value As Integer)
            _NohinshoMarginTop = value
            Save("NohinshoMarginTop", value)
        End Set
    End Property
    Public Shared Property NohinshoSize As String
        Get
            Return _NohinshoSize
        End Get
        Set(value As String)
            _NohinshoSize = value
            Save("NohinshoSize", value)
        End Set
    End Property
    Public Shared Property NohinshoType As String
        Get
            Return _NohinshoType
        End Get
        Set(value As String)
            _NohinshoType = value
            Save("NohinshoType", value)
        End Set
    End Property
    Public Shared Property NotFBAOnly As Integer
        Get
            Return _NotFBAOnly
        End Get
        Set(value As Integer)
            _NotFBAOnly = value
            Save("NotFBAOnly", value)
        End Set
    End Property
    Public Shared Property OrderMailTitle As String
        Get
            Return _OrderMailTitle
        End Get
        Set(value As String)
            _OrderMailTitle = value
            Save("OrderMailTitle", value)
        End Set
    End Property
    Public Shared Property PasswordID As String
        Get
            Return _PasswordID
        End Get
        Set(value As String)
            _PasswordID = value
            Save("PasswordID", value)
        End Set
    End Property
    Public Shared Property PickingIndex As String
        Get
            Return _PickingIndex
        End Get
        Set(value As String)
            _PickingIndex = value
            Save("PickingIndex", value)
        End Set
    End Property
    Public Shared Property PickingTanaWidth As Integer
        Get
            Return _PickingTanaWidth
        End Get
        Set(value As Integer)
            _PickingTanaWidth = value
            Save("PickingTanaWidth", value)
        End Set
    End Property
    Public Shared Property PopPort As Integer
        Get
            Return _PopPort
        End Get
        Set(value As Integer)
            _PopPort = value
            Save("PopPort", value)
        End Set
    End Property
    Public Shared Property PopUseSsl As Boolean
        Get
            Return _PopUseSsl
        End Get
        Set(value As Boolean)
            _PopUseSsl = value
            Save("PopUseSsl", value)
        End Set
    End Property
    Public Shared Property PriceChangeBounds As String
        Get
            Return _PriceChangeBounds
        End Get
        Set(value As String)
            _PriceChangeBounds = value
            Save("PriceChangeBounds", value)
        End Set
    End Property
    Public Shared Property QuatetiaMailAddress As String
        Get
            Return _QuatetiaMailAddress
        End Get
        Set(value As String)
            _QuatetiaMailAddress = value
            Save("QuatetiaMailAddress", value)
        End Set
    End Property
    Public Shared Property QuatetiaMailPassword As String
        Get
            Return _QuatetiaMailPassword
        End Get
        Set(value As String)
            _QuatetiaMailPassword = value
            Save("QuatetiaMailPassword", value)
        End Set
    End Property
    Public Shared Property QuatetiaMessageID As String
        Get
            Return _QuatetiaMessageID
        End Get
        Set(value As String)
            _QuatetiaMessageID = value
            Save("QuatetiaMessageID", value)
        End Set
    End Property
    Public Shared Property QuatetiaPopPort As Integer
        Get
            Return _QuatetiaPopPort
        End Get
        Set(value As Integer)
            _QuatetiaPopPort = value
            Save("QuatetiaPopPort", value)
        End Set
    End Property
    Public Shared Property QuatetiaPopServer As String
        Get
            Return _QuatetiaPopServer
        End Get
        Set(value As String)
            _QuatetiaPopServer = value
            Save("QuatetiaPopServer", value)
        End Set
    End Property
    Public Shared Property QuatetiaPopUseSsl As Boolean
        Get
            Return _QuatetiaPopUseSsl
        End Get
        Set(value As Boolean)
            _QuatetiaPopUseSsl = value
            Save("QuatetiaPopUseSsl", value)
        End Set
    End Property
    Public Shared Property QuatetiaReceivedDate As Date
        Get
            Return _QuatetiaReceivedDate
        End Get
        Set(value As Date)
            _QuatetiaReceivedDate = value
            Save("QuatetiaReceivedDate", value)
        End Set
    End Property
    Public Shared Property Ryosyusyo As String
        Get
            Return _Ryosyusyo
        End Get
        Set(value As String)
            _Ryosyusyo = value
            Save("Ryosyusyo", value)
        End Set
    End Property
    Public Shared Property SKUpost As String
        Get
            Return _SKUpost
        End Get
        Set(value As String)
            _SKUpost = value
            Save("SKUpost", value)
        End Set
    End Property
    Public Shared Property SKUpre As String
        Get
            Return _SKUpre
        End Get
        Set(value As String)
            _SKUpre = value
            Save("SKUpre", value)
        End Set
    End Property
    Public Shared Property SKUprefix As String
        Get
            Return _SKUprefix
        End Get
        Set(value As String)
            _SKUprefix = value
            Save("SKUprefix", value)
        End Set
    End Property
    Public Shared Property SKUprefixFBA As String
        Get
            Return _SKUprefixFBA
        End Get
        Set(value As String)
            _SKUprefixFBA = value
            Save("SKUprefixFBA", value)
        End Set
    End Property
    Public Shared Property SaitekikaFbaUpdateFlag As Boolean
        Get
            Return _SaitekikaFbaUpdateFlag
        End Get
        Set(value As Boolean)
            _SaitekikaFbaUpdateFlag = value
            Save("SaitekikaFbaUpdateFlag", value)
        End Set
    End Property
    Public Shared Property SaitekikaKankaku As Integer
        Get
            Return _SaitekikaKankaku
        End Get
        Set(value As Integer)
            _SaitekikaKankaku = value
            Save("SaitekikaKankaku", value)
        End Set
    End Property
    Public Shared Property SellerID As String
        Get
            Return _SellerID
        End Get
        Set(value As String)
            _SellerID = value
            Save("SellerID", value)
        End Set
    End Property
    Public Shared Property SelvotroBounds As String
        Get
            Return _SelvotroBounds
        End Get
        Set(value As String)
            _SelvotroBounds = value
            Save("SelvotroBounds", value)
        End Set
    End Property
    Public Shared Property SelvotroComment As String
        Get
            Return _SelvotroComment
        End Get
        Set(value As String)
            _SelvotroComment = value
            Save("SelvotroComment", value)
        End Set
    End Property
    Public Shared Property SelvotroFBAComment As String
        Get
            Return _SelvotroFBAComment
        End Get
        Set(value As String)
            _SelvotroFBAComment = value
            Save("SelvotroFBAComment", value)
        End Set
    End Property
    Public Shared Property SelvotroFBAHojoComment As String
        Get
            Return _SelvotroFBAHojoComment
        End Get
        Set(value As String)
            _SelvotroFBAHojoComment = value
            Save("SelvotroFBAHojoComment", value)
        End Set
    End Property
    Public Shared Property SelvotroFBAJogenKakaku As String
        Get
            Return _SelvotroFBAJogenKakaku
        End Get
        Set(value As String)
            _SelvotroFBAJogenKakaku = value
            Save("SelvotroFBAJogenKakaku", value)
        End Set
    End Property
    Public Shared Property SelvotroFBAKagenKakaku As String
        Get
            Return _SelvotroFBAKagenKakaku
        End Get
        Set(value As String)
            _SelvotroFBAKagenKakaku = value
            Save("SelvotroFBAKagenKakaku", value)
        End Set
    End Property
    Public Shared Property SelvotroFBAKaigaiHassou As Integer
        Get
            Return _SelvotroFBAKaigaiHassou
        End Get
        Set(value As Integer)
            _SelvotroFBAKaigaiHassou = value
            Save("SelvotroFBAKaigaiHassou", value)
        End Set
    End Property
    Public Shared Property SelvotroFBAPointNum As String
        Get
            Return _SelvotroFBAPointNum
        End Get
        Set(value As String)
            _SelvotroFBAPointNum = value
            Save("SelvotroFBAPointNum", value)
        End Set
    End Property
    Public Shared Property SelvotroFBASiireKingaku As String
        Get
            Return _SelvotroFBASiireKingaku
        End Get
        Set(value As String)
            _SelvotroFBASiireKingaku = value
            Save("SelvotroFBASiireKingaku", value)
        End Set
    End Property
    Public Shared Property SelvotroHaisouryou As String
        Get
            Return _SelvotroHaisouryou
        End Get
        Set(value As String)
            _SelvotroHaisouryou = value
            Save("SelvotroHaisouryou", value)
        End Set
    End Property
    Public Shared Property SelvotroHojoComment As String
        Get
            Return _SelvotroHojoComment
        End Get
        Set(value As String)
            _SelvotroHojoComment = value
            Save("SelvotroHojoComment", value)
        End Set
    End Property
    Public Shared Property SelvotroJogenKakaku As String
        Get
            Return _SelvotroJogenKakaku
        End Get
        Set(value As String)
            _SelvotroJogenKakaku = value
            Save("SelvotroJogenKakaku", value)
        End Set
    End Property
    Public Shared Property SelvotroKagenKakaku As String
        Get
            Return _SelvotroKagenKakaku
        End Get
        Set(value As String)
            _SelvotroKagenKakaku = value
            Save("SelvotroKagenKakaku", value)
        End Set
    End Property
    Public Shared Property SelvotroKaigaiHassou As Integer
        Get
            Return _SelvotroKaigaiHassou
        End Get
        Set(value As Integer)
            _SelvotroKaigaiHassou = value
            Save("SelvotroKaigaiHassou", value)
        End Set
    End Property
    Public Shared Property SelvotroPointNum As String
        Get
            Return _SelvotroPointNum
        End Get
        Set(value As String)
            _SelvotroPointNum = value
            Save("SelvotroPointNum", value)
        End Set
    End Property
    Public Shared Property SelvotroSGIs As String
        Get
            Return _SelvotroSGIs
        End Get
        Set(value As String)
            _SelvotroSGIs = value
            Save("SelvotroSGIs", value)
        End Set
    End Property
    Public Shared Property SelvotroSaiyasuneRate As Double
        Get
            Return _SelvotroSaiyasuneRate
        End Get
        Set(value As Double)
            _SelvotroSaiyasuneRate = value
            Save("SelvotroSaiyasuneRate", value)
        End Set
    End Property
    Public Shared Property SelvotroShipGroup As String
        Get
            Return _SelvotroShipGroup
        End Get
        Set(value As String)
            _SelvotroShipGroup = value
            Save("SelvotroShipGroup", value)
        End Set
    End Property
    Public Shared Property SelvotroSiireKingaku As String
        Get
            Return _SelvotroSiireKingaku
        End Get
        Set(value As String)
            _SelvotroSiireKingaku = value
            Save("SelvotroSiireKingaku", value)
        End Set
    End Property
    Public Shared Property SelvotroSinpinRate As Double
        Get
            Return _SelvotroSinpinRate
        End Get
        Set(value As Double)
            _SelvotroSinpinRate = value
            Save("SelvotroSinpinRate", value)
        End Set
    End Property
    Public Shared Property ShipCompany As String
        Get
            Return _ShipCompany
        End Get
        Set(value As String)
            _ShipCompany = value
            Save("ShipCompany", value)
        End Set
    End Property
    Public Shared Property ShipCompany2 As String
        Get
            Return _ShipCompany2
        End Get
        Set(value As String)
            _ShipCompany2 = value
            Save("ShipCompany2", value)
        End Set
    End Property
    Public Shared Property ShipCompany3 As String
        Get
            Return _ShipCompany3
        End Get
        Set(value As String)
            _ShipCompany3 = value
            Save("ShipCompany3", value)
        End Set
    End Property
    Public Shared Property ShipGroup As String
        Get
            Return _ShipGroup
        End Get
        Set(value As String)
            _ShipGroup = value
            Save("ShipGroup", value)
        End Set
    End Property
    Public Shared Property ShipMethod As String
        Get
            Return _ShipMethod
        End Get
        Set(value As String)
            _ShipMethod = value
            Save("ShipMethod", value)
        End Set
    End Property
    Public Shared Property ShipMethod2 As String
        Get
            Return _ShipMethod2
        End Get
        Set(value As String)
            _ShipMethod2 = value
            Save("ShipMethod2", value)
        End Set
    End Property
    Public Shared Property ShipMethod3 As String
        Get
            Return _ShipMethod3
        End Get
        Set(value As String)
            _ShipMethod3 = value
            Save("ShipMethod3", value)
        End Set
    End Property
    Public Shared Property ShippingMailTitle As String
        Get
            Return _ShippingMailTitle
        End Get
        Set(value As String)
            _ShippingMailTitle = value
            Save("ShippingMailTitle", value)
        End Set
    End Property
    Public Shared Property SmtpUseSsl As Boolean
        Get
            Return _SmtpUseSsl
        End Get
        Set(value As Boolean)
            _SmtpUseSsl = value
            Save("SmtpUseSsl", value)
        End Set
    End Property
    Public Shared Property Sonota As Integer
        Get
            Return _Sonota
        End Get
        Set(value As Integer)
            _Sonota = value
            Save("Sonota", value)
        End Set
    End Property
    Public Shared Property Souryou As Integer
        Get
            Return _Souryou
        End Get
        Set(value As Integer)
            _Souryou = value
            Save("Souryou", value)
        End Set
    End Property
    Public Shared Property SouryouBook As Integer
        Get
            Return _SouryouBook
        End Get
        Set(value As Integer)
            _SouryouBook = value
            Save("SouryouBook", value)
        End Set
    End Property
    Public Shared Property SouryouDVD As Integer
        Get
            Return _SouryouDVD
        End Get
        Set(value As Integer)
            _SouryouDVD = value
            Save("SouryouDVD", value)
        End Set
    End Property
    Public Shared Property SouryouMusic As Integer
        Get
            Return _SouryouMusic
        End Get
        Set(value As Integer)
            _SouryouMusic = value
            Save("SouryouMusic", value)
        End Set
    End Property
    Public Shared Property SouryouOther As Integer
        Get
            Return _SouryouOther
        End Get
        Set(value As Integer)
            _SouryouOther = value
            Save("SouryouOther", value)
        End Set
    End Property
    Public Shared Property SouryouVideo As Integer
        Get
            Return _SouryouVideo
        End Get
        Set(value As Integer)
            _SouryouVideo = value
            Save("SouryouVideo", value)
        End Set
    End Property
    Public Shared Property SpApiOAuthFlag As Boolean
        Get
            Return _SpApiOAuthFlag
        End Get
        Set(value As Boolean)
            _SpApiOAuthFlag = value
            Save("SpApiOAuthFlag", value)
        End Set
    End Property
    Public Shared Property SpApiRefreshToken As String
        Get
            Return _SpApiRefreshToken
        End Get
        Set(value As String)
            _SpApiRefreshToken = value
            Save("SpApiRefreshToken", value)
        End Set
    End Property
    Public Shared Property StartPGVersion As String
        Get
            Return _StartPGVersion
        End Get
        Set(value As String)
            _StartPGVersion = value
            Save("StartPGVersion", value)
        End Set
    End Property
    Public Shared Property SupplierDeclaredDGHZRegulation As String
        Get
            Return _SupplierDeclaredDGHZRegulation
        End Get
        Set(value As String)
            _SupplierDeclaredDGHZRegulation = value
            Save("SupplierDeclaredDGHZRegulation", value)
        End Set
    End Property
    Public Shared Property SyuppinLimit As String
        Get
            Return _SyuppinLimit
        End Get
        Set(value As String)
            _SyuppinLimit = value
            Save("SyuppinLimit", value)
        End Set
    End Property
    Public Shared Property SyuppinLimitList As String
        Get
            Return _SyuppinLimitList
        End Get
        Set(value As String)
            _SyuppinLimitList = value
            Save("SyuppinLimitList", value)
        End Set
    End Property
    Public Shared Property SyuppinShipGroup As String
        Get
            Return _SyuppinShipGroup
        End Get
        Set(value As String)
            _SyuppinShipGroup = value
            Save("SyuppinShipGroup", value)
        End Set
    End Property
    Public Shared Property TeikiReport As Integer
        Get
            Return _TeikiReport
        End Get
        Set(value As Integer)
            _TeikiReport = value
            Save("TeikiReport", value)
        End Set
    End Property
    Public Shared Property TimeOut As Integer
        Get
            Return _TimeOut
        End Get
        Set(value As Integer)
            _TimeOut = value
            Save("TimeOut", value)
        End Set
    End Property
    Public Shared Property Tool As Integer
        Get
            Return _Tool
        End Get
        Set(value As Integer)
            _Tool = value
            Save("Tool", value)
        End Set
    End Property
    Public Shared Property UnderPriceSiire As Integer
        Get
            Return _UnderPriceSiire
        End Get
        Set(value As Integer)
            _UnderPriceSiire = value
            Save("UnderPriceSiire", value)
        End Set
    End Property
    Public Shared Property UpConditionOnlyPercent As Integer
        Get
            Return _UpConditionOnlyPercent
        End Get
        Set(value As Integer)
            _UpConditionOnlyPercent = value
            Save("UpConditionOnlyPercent", value)
        End Set
    End Property
    Public Shared Property UsedCartPercent As Double
        Get
            Return _UsedCartPercent
        End Get
        Set(value As Double)
            _UsedCartPercent = value
            Save("UsedCartPercent", value)
        End Set
    End Property
    Public Shared Property UsedCartYen As Integer
        Get
            Return _UsedCartYen
        End Get
        Set(value As Integer)
            _UsedCartYen = value
            Save("UsedCartYen", value)
        End Set
    End Property
    Public Shared Property UserID As Integer
        Get
            Return _UserID
        End Get
        Set(value As Integer)
            _UserID = value
            Save("UserID", value)
        End Set
    End Property
    Public Shared Property Version As String
        Get
            Return _Version
        End Get
        Set(value As String)
            _Version = value
            Save("Version", value)
        End Set
    End Property
    Public Shared Property bolA As Boolean
        Get
            Return _bolA
        End Get
        Set(value As Boolean)
            _bolA = value
            Save("bolA", value)
        End Set
    End Property
    Public Shared Property bolB As Boolean
        Get
            Return _bolB
        End Get
        Set(value As Boolean)
            _bolB = value
            Save("bolB", value)
        End Set
    End Property
    Public Shared Property bolBeforePOP As Boolean
        Get
            Return _bolBeforePOP
        End Get
        Set(value As Boolean)
            _bolBeforePOP = value
            Save("bolBeforePOP", value)
        End Set
    End Property
    Public Shared Property bolC As Boolean
        Get
            Return _bolC
        End Get
        Set(value As Boolean)
            _bolC = value
            Save("bolC", value)
        End Set
    End Property
    Public Shared Property bolD As Boolean
        Get
            Return _bolD
        End Get
        Set(value As Boolean)
            _bolD = value
            Save("bolD", value)
        End Set
    End Property
    Public Shared Property bolE As Boolean
        Get
            Return _bolE
        End Get
        Set(value As Boolean)
            _bolE = value
            Save("bolE", value)
        End Set
    End Property
    Public Shared Property intB As Integer
        Get
            Return _intB
        End Get
        Set(value As Integer)
            _intB = value
            Save("intB", value)
        End Set
    End Property
    Public Shared Property intC As Integer
        Get
            Return _intC
        End Get
        Set(value As Integer)
            _intC = value
            Save("intC", value)
        End Set
    End Property
    Public Shared Property isAmazonCartPercent As Boolean
        Get
            Return _isAmazonCartPercent
        End Get
        Set(value As Boolean)
            _isAmazonCartPercent = value
            Save("isAmazonCartPercent", value)
        End Set
    End Property
    Public Shared Property isAmazonCartYen As Boolean
        Get
            Return _isAmazonCartYen
        End Get
        Set(value As Boolean)
            _isAmazonCartYen = value
            Save("isAmazonCartYen", value)
        End Set
    End Property
    Public Shared Property isBigShop As Boolean
        Get
            Return _isBigShop
        End Get
        Set(value As Boolean)
            _isBigShop = value
            Save("isBigShop", value)
        End Set
    End Property
    Public Shared Property isCartNotPriceChange As Boolean
        Get
            Return _isCartNotPriceChange
        End Get
        Set(value As Boolean)
            _isCartNotPriceChange = value
            Save("isCartNotPriceChange", value)
        End Set
    End Property
    Public Shared Property isDeliveryCompanyAdded As Boolean
        Get
            Return _isDeliveryCompanyAdded
        End Get
        Set(value As Boolean)
            _isDeliveryCompanyAdded = value
            Save("isDeliveryCompanyAdded", value)
        End Set
    End Property
    Public Shared Property isDownConditionOnly As Boolean
        Get
            Return _isDownConditionOnly
        End Get
        Set(value As Boolean)
            _isDownConditionOnly = value
            Save("isDownConditionOnly", value)
        End Set
    End Property
    Public Shared Property isFBALowPrice As Boolean
        Get
            Return _isFBALowPrice
        End Get
        Set(value As Boolean)
            _isFBALowPrice = value
            Save("isFBALowPrice", value)
        End Set
    End Property
    Public Shared Property isFBAOnly As Boolean
        Get
            Return _isFBAOnly
        End Get
        Set(value As Boolean)
            _isFBAOnly = value
            Save("isFBAOnly", value)
        End Set
    End Property
    Public Shared Property isFBA_MWSUpdateClear As Boolean
        Get
            Return _isFBA_MWSUpdateClear
        End Get
        Set(value As Boolean)
            _isFBA_MWSUpdateClear = value
            Save("isFBA_MWSUpdateClear", value)
        End Set
    End Property
    Public Shared Property isHighUnderLimitNoIgnore As Boolean
        Get
            Return _isHighUnderLimitNoIgnore
        End Get
        Set(value As Boolean)
            _isHighUnderLimitNoIgnore = value
            Save("isHighUnderLimitNoIgnore", value)
        End Set
    End Property
    Public Shared Property isHoboSinpinNotPriceChange As Boolean
        Get
            Return _isHoboSinpinNotPriceChange
        End Get
        Set(value As Boolean)
            _isHoboSinpinNotPriceChange = value
            Save("isHoboSinpinNotPriceChange", value)
        End Set
    End Property
    Public Shared Property isKaYen As Boolean
        Get
            Return _isKaYen
        End Get
        Set(value As Boolean)
            _isKaYen = value
            Save("isKaYen", value)
        End Set
    End Property
    Public Shared Property isLabelPhonePrint As Boolean
        Get
            Return _isLabelPhonePrint
        End Get
        Set(value As Boolean)
            _isLabelPhonePrint = value
            Save("isLabelPhonePrint", value)
        End Set
    End Property
    Public Shared Property isLowRating As Boolean
        Get
            Return _isLowRating
        End Get
        Set(value As Boolean)
            _isLowRating = value
            Save("isLowRating", value)
        End Set
    End Property
    Public Shared Property isMWS As Boolean
        Get
            Return _isMWS
        End Get
        Set(value As Boolean)
            _isMWS = value
            Save("isMWS", value)
        End Set
    End Property
    Public Shared Property isMinumumCheckIntervalChanged As Boolean
        Get
            Return _isMinumumCheckIntervalChanged
        End Get
        Set(value As Boolean)
            _isMinumumCheckIntervalChanged = value
            Save("isMinumumCheckIntervalChanged", value)
        End Set
    End Property
    Public Shared Property isNewCartPercent As Boolean
        Get
            Return _isNewCartPercent
        End Get
        Set(value As Boolean)
            _isNewCartPercent = value
            Save("isNewCartPercent", value)
        End Set
    End Property
    Public Shared Property isNewCartYen As Boolean
        Get
            Return _isNewCartYen
        End Get
        Set(value As Boolean)
            _isNewCartYen = value
            Save("isNewCartYen", value)
        End Set
    End Property
    Public Shared Property isNotCOD As Boolean
        Get
            Return _isNotCOD
        End Get
        Set(value As Boolean)
            _isNotCOD = value
            Save("isNotCOD", value)
        End Set
    End Property
    Public Shared Property isNotCVS As Boolean
        Get
            Return _isNotCVS
        End Get
        Set(value As Boolean)
            _isNotCVS = value
            Save("isNotCVS", value)
        End Set
    End Property
    Public Shared Property isNotFBAOnly As Boolean
        Get
            Return _isNotFBAOnly
        End Get
        Set(value As Boolean)
            _isNotFBAOnly = value
            Save("isNotFBAOnly", value)
        End Set
    End Property
    Public Shared Property isQuatetiaCsv As Boolean
        Get
            Return _isQuatetiaCsv
        End Get
        Set(value As Boolean)
            _isQuatetiaCsv = value
            Save("isQuatetiaCsv", value)
        End Set
    End Property
    Public Shared Property isRemoveUsed As Boolean
        Get
            Return _isRemoveUsed
        End Get
        Set(value As Boolean)
            _isRemoveUsed = value
            Save("isRemoveUsed", value)
        End Set
    End Property
    Public Shared Property isRyosyusyo As Boolean
        Get
            Return _isRyosyusyo
        End Get
        Set(value As Boolean)
            _isRyosyusyo = value
            Save("isRyosyusyo", value)
        End Set
    End Property
    Public Shared Property isSKUSort As Boolean
        Get
            Return _isSKUSort
        End Get
        Set(value As Boolean)
            _isSKUSort = value
            Save("isSKUSort", value)
        End Set
    End Property
    Public Shared Property isSPAPI As Boolean
        Get
            Return _isSPAPI
        End Get
        Set(value As Boolean)
            _isSPAPI = value
            Save("isSPAPI", value)
        End Set
    End Property
    Public Shared Property isSelvotroAutoTuika As Boolean
        Get
            Return _isSelvotroAutoTuika
        End Get
        Set(value As Boolean)
            _isSelvotroAutoTuika = value
            Save("isSelvotroAutoTuika", value)
        End Set
    End Property
    Public Shared Property isSelvotroZenkaku As Boolean
        Get
            Return _isSelvotroZenkaku
        End Get
        Set(value As Boolean)
            _isSelvotroZenkaku = value
            Save("isSelvotroZenkaku", value)
        End Set
    End Property
    Public Shared Property isSinpinNotPriceChange As Boolean
        Get
            Return _isSinpinNotPriceChange
        End Get
        Set(value As Boolean)
            _isSinpinNotPriceChange = value
            Save("isSinpinNotPriceChange", value)
        End Set
    End Property
    Public Shared Property isSuspendedAdded As Boolean
        Get
            Return _isSuspendedAdded
        End Get
        Set(value As Boolean)
            _isSuspendedAdded = value
            Save("isSuspendedAdded", value)
        End Set
    End Property
    Public Shared Property isTeikiReport As Boolean
        Get
            Return _isTeikiReport
        End Get
        Set(value As Boolean)
            _isTeikiReport = value
            Save("isTeikiReport", value)
        End Set
    End Property
    Public Shared Property isTestNotPass As Boolean
        Get
            Return _isTestNotPass
        End Get
        Set(value As Boolean)
            _isTestNotPass = value
            Save("isTestNotPass", value)
        End Set
    End Property
    Public Shared Property isUnderPriceSiire As Boolean
        Get
            Return _isUnderPriceSiire
        End Get
        Set(value As Boolean)
            _isUnderPriceSiire = value
            Save("isUnderPriceSiire", value)
        End Set
    End Property
    Public Shared Property isUpConditionOnly As Boolean
        Get
            Return _isUpConditionOnly
        End Get
        Set(value As Boolean)
            _isUpConditionOnly = value
            Save("isUpConditionOnly", value)
        End Set
    End Property
    Public Shared Property isUsedCartPercent As Boolean
        Get
            Return _isUsedCartPercent
        End Get
        Set(value As Boolean)
            _isUsedCartPercent = value
            Save("isUsedCartPercent", value)
        End Set
    End Property
    Public Shared Property isUsedCartYen As Boolean
        Get
            Return _isUsedCartYen
        End Get
        Set(value As Boolean)
            _isUsedCartYen = value
            Save("isUsedCartYen", value)
        End Set
    End Property
    Public Shared Property strA As String
        Get
            Return _strA
        End Get
        Set(value As String)
            _strA = value
            Save("strA", value)
        End Set
    End Property
    Public Shared Property strB As String
        Get
            Return _strB
        End Get
        Set(value As String)
            _strB = value
            Save("strB", value)
        End Set
    End Property
    Public Shared Property strC As String
        Get
            Return _strC
        End Get
        Set(value As String)
            _strC = value
            Save("strC", value)
        End Set
    End Property
    Public Shared Property strD As String
        Get
            Return _strD
        End Get
        Set(value As String)
            _strD = value
            Save("strD", value)
        End Set
    End Property
End Class
End Namespace
