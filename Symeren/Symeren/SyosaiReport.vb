' Builds one listing record from a split report row, finding each column through the
' header-to-index table frmFBADataConvert.htSSR rather than by fixed position. Required columns
' are read directly, while optional ones are first checked in htSSR and get defaults when absent.
' Status records the outcome: 0 means parsed, 1 means the item name is missing, and 2 means an
' exception stopped parsing, which leaves later fields at their defaults.
Option Explicit On
Namespace Symeren
Friend Class SyosaiReport
    Public SyohinMei As String
    Public SyuppinId As String
    Public SKU As String
    Public Kakaku As Decimal
    Public Suryo As String
    Public Syuppinbi As Date
    Public SyohinIDType As Integer
    Public Comment As String
    Public Condition As Integer
    Public KokugaiHassou As Integer
    Public ExpeditedShipping As String
    Public SyohinID As String
    Public ZaikoSu As String
    Public FullfilmentChannel As String
    Public SiyousinaiSiharaiHouhou As String
    Public Status As Integer = 0
    Public ShipGroup As String

    ''' <summary>
    ''' A missing name sets Status to 1 but parsing continues, so a later failure can still
    ''' overwrite it with 2.
    ''' </summary>
    Public Sub New(ByVal item() As String)
        Try
            '商品名が取得できない場合
            If item(frmFBADataConvert.htSSR("item-name")) Is Nothing OrElse
                item(frmFBADataConvert.htSSR("item-name")) = "" Then
                Status = 1
            Else
                ' Truncates the name to at most 140 characters: a 200-character name keeps its
                ' first 140, and a 50-character name is kept whole.
                SyohinMei = item(frmFBADataConvert.htSSR("item-name")).Substring(0,
                                                            CInt(IIf(Len(item(frmFBADataConvert.htSSR("item-name"))) >
                                                            140, 140, Len(item(frmFBADataConvert.htSSR("item-name"))))))
            End If
            SyuppinId = item(frmFBADataConvert.htSSR("listing-id"))
            SKU = item(frmFBADataConvert.htSSR("seller-sku"))
            ' CDec and CInt throw on non-numeric text, which jumps straight to the Catch and sets
            ' Status to 2.
            Kakaku = CDec(item(frmFBADataConvert.htSSR("price")))
            Suryo = item(frmFBADataConvert.htSSR("quantity"))
            Syuppinbi = ConvertDate(item(frmFBADataConvert.htSSR("open-date")))
            SyohinIDType = CInt(item(frmFBADataConvert.htSSR("product-id-type")))
            Comment = CStr(item(frmFBADataConvert.htSSR("item-note")))
            Condition = CInt(item(frmFBADataConvert.htSSR("item-condition")))
            ' Falls back to 11 both when the column is absent and when its value is not numeric.
            ' For example, an empty cell gives 11 rather than a conversion error.
            If Not frmFBADataConvert.htSSR("will-ship-internationally") Is Nothing AndAlso
                IsNumeric(item(frmFBADataConvert.htSSR("will-ship-internationally"))) Then
                KokugaiHassou = CInt(item(frmFBADataConvert.htSSR("will-ship-internationally")))
            Else
                KokugaiHassou = 11
            End If

            If Not frmFBADataConvert.htSSR("expedited-shipping") Is Nothing Then
                ExpeditedShipping = item(frmFBADataConvert.htSSR("expedited-shipping"))
            Else
                ExpeditedShipping = ""
            End If

            If Not frmFBADataConvert.htSSR("product-id") Is Nothing Then
                SyohinID = item(frmFBADataConvert.htSSR("product-id"))
            Else
                SyohinID = ""
            End If


            If Not frmFBADataConvert.htSSR("pending-quantity") Is Nothing Then
                ZaikoSu = item(frmFBADataConvert.htSSR("pending-quantity"))
            Else
                ' ZaikoSu is kept as text, so its default is the string "0".
                ZaikoSu = CStr(0)
            End If

            If Not frmFBADataConvert.htSSR("fulfillment-channel") Is Nothing Then
                FullfilmentChannel = item(frmFBADataConvert.htSSR("fulfillment-channel")).Trim
            Else
                FullfilmentChannel = "DEFAULT"
            End If


            If Not frmFBADataConvert.htSSR("optional-payment-type-exclusion") Is Nothing Then
                SiyousinaiSiharaiHouhou = item(frmFBADataConvert.htSSR("optional-payment-type-exclusion"))
            Else
                SiyousinaiSiharaiHouhou = ""
            End If

            If Not frmFBADataConvert.htSSR("merchant-shipping-group") Is Nothing Then
                ShipGroup = item(frmFBADataConvert.htSSR("merchant-shipping-group"))
            Else
                ShipGroup = ""
            End If

        Catch ex As Exception
            ' Fields assigned before the failing line keep their values, and only Status shows
            ' that the record is incomplete.
            Status = 2

        End Try
    End Sub

End Class
End Namespace
