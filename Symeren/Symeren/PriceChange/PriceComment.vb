' Works out the price that makes this listing's total, its price plus its own shipping, match a
' competing seller's total. setPrice records the competitor and takes this listing's shipping from
' UtilSymeren.getShippingPrice. setPairShippingPrice then picks the competitor's shipping and
' flags Amazon or FBA competitors along the way. The remaining public fields are not touched here.
Imports Symeren.DB
Imports Symeren.UtilSymeren
Imports System.Web
Imports Symeren.GoodsDetail
Imports Symeren.Parameters

Namespace Symeren.PriceChange
Public Class PriceComment
    Public Price As Integer
    Public PairPrice As Integer
    Public PairShippingPrice As Integer
    Public Comment As String
    Public TotalPrice As Integer
    Public ShippingPrice As Integer
    Public isPairFBA As Boolean
    Public isPairAmazon As Boolean
    Public isNotPriceChange As Boolean
    Public MyShippingPrice As Integer
    Public PairOS As OtherSeller
    Public status As String
    Public isNotCompare As Boolean

    Public Sub setPrice(ByVal OS As OtherSeller, ByVal GI As GoodsInfo)
        PairOS = OS
        If PairOS IsNot Nothing Then
            ' With no competitor, PairPrice keeps its previous value, which is 0 on a new object.
            PairPrice = OS.Price

        End If
        MyShippingPrice = UtilSymeren.getShippingPrice(GI)
        setPairShippingPrice(OS, GI)

        Dim total As Integer = PairPrice + PairShippingPrice
        ' For example, a pair price of 1000, pair shipping of 350 and own shipping of 257 give a
        ' Price of 1093. Price goes negative if own shipping exceeds the pair total.
        Price = total - MyShippingPrice

    End Sub

    Private Sub setPairShippingPrice(ByVal OS As OtherSeller, ByVal GI As GoodsInfo)
        ' Amazon, FBA and this one seller ID are treated as charging no shipping, and that seller
        ' ID is flagged the same way as Amazon.
        If OS IsNot Nothing AndAlso (OS.isAmazon Or OS.IsFBA Or OS.SellerID = "AN1VRQENFRJN5") Then
            If OS.isAmazon Or OS.SellerID = "AN1VRQENFRJN5" Then

                isPairAmazon = True

            Else

                isPairFBA = True

            End If

            PairShippingPrice = 0
            Return

        End If

        ' MWS goods use the competitor's reported shipping, or 0 when there is no competitor.
        If GI.isMWS Then
            If OS IsNot Nothing Then
                PairShippingPrice = OS.ShippingPrice
            Else
                PairShippingPrice = 0
            End If
            Exit Sub
        End If

        ' In every other case shipping comes from a per-genre parameter, and a missing outline or
        ' an unmatched genre falls back to SouryouOther.
        If GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre = "Book" Then
            PairShippingPrice = Parameters.SouryouBook

        ElseIf GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre = "Video" Then
            PairShippingPrice = Parameters.SouryouVideo

        ElseIf GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre = "Music" Then
            PairShippingPrice = Parameters.SouryouMusic

        ElseIf GI.GoodsOutline IsNot Nothing AndAlso GI.GoodsOutline.Genre = "DVD" Then
            PairShippingPrice = Parameters.SouryouDVD

        Else
            PairShippingPrice = Parameters.SouryouOther

        End If
    End Sub
End Class
End Namespace
