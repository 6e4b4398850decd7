' Builds one typed listing record from a CSV row that has already been split into cells. Each
' column is found by header name through frmFBADataImport.htSSR, which must be filled before any
' instance is made. The columns up to item-condition are read without checking that their lookup
' exists; the later ones fall back to defaults when their lookup gives Nothing. Option Strict Off
' lets string cells be assigned straight to Integer fields. A cell that will not convert, or an
' index past the row's end, jumps to the catch and sets Status to 2.
Option Strict Off
Option Explicit On

Namespace Symeren
    ''' <summary>
    ''' One instance per report row. The caller reads Status to decide whether the row is usable.
    ''' </summary>
    Friend Class SyosaiImportReport
        Public SyohinMei As String '商品名
        Public SyuppinId As String 'サポート済み出品ID
        Public SKU As String
        Public Kakaku As Integer '価格
        ''' <summary>
        ''' Kept as the raw cell text, so a blank or non-numeric quantity does not fail the row.
        ''' </summary>
        Public Suryo As String '残り数量
        Public Syuppinbi As Date '出品日
        Public SyohinIDType As Integer '商品ID種別
        Public Comment As String 'コメント
        Public Condition As Integer '商品のコンディション
        Public KokugaiHassou As Integer 'Amazonは国外への発送を行っているか
        Public ExpeditedShipping As String 'Amazonでは最優先配送を行っているか
        Public SyohinID As String '出品品の商品ID
        ''' <summary>
        ''' Declared as String, so the fallback 0 further down is stored as the text "0".
        ''' </summary>
        Public ZaikoSu As String '保留中の販売点数
        Public FullfilmentChannel As String 'フルフィルメントチャネル
        Public SiyousinaiSiharaiHouhou As String '使用しない支払い方法のタイプ
        ''' <summary>
        ''' Status 1 does not stop parsing, so the other fields are still filled. A later exception
        ''' overwrites it with 2.
        ''' </summary>
        Public Status As Integer '0-正常
        '1-商品名空
        '2-Convert時の例外
        Public ShipGroup As String '配送グループ
        Public BusinessPrice As Integer 'ビジネス価格
        Public QuantityPriceType As String '数量割引の価格タイプ
        Public QuantityLowerBound1 As Integer 'エントリー数量割引１回目の数量
        Public QuantityPrice1 As Integer 'エントリー数量割引１回目の価格
        Public QuantityLowerBound2 As Integer 'エントリー数量割引２回目の数量
        Public QuantityPrice2 As Integer 'エントリー数量割引２回目の価格
        Public QuantityLowerBound3 As Integer 'エントリー数量割引３回目の数量
        Public QuantityPrice3 As Integer 'エントリー数量割引３回目の価格
        Public QuantityLowerBound4 As Integer 'エントリー数量割引４回目の数量
        Public QuantityPrice4 As Integer 'エントリー数量割引４回目の価格
        Public QuantityLowerBound5 As Integer 'エントリー数量割引５回目の数量
        Public QuantityPrice5 As Integer 'エントリー数量割引５回目の価格
        ''' <summary>
        ''' 初期化
        ''' </summary>
        ''' <param name="item">csv行</param>
        Public Sub New(item As String())
            ' The Try is reset to 0 here, so only the empty-name check or the catch can change it.
            ' Fields assigned before an exception keep their values, and the rest stay at their
            ' type defaults.
            Status = 0
            Try
                ' In a VB string comparison a Nothing cell also equals "", so both cases give
                ' Status 1 and leave SyohinMei as Nothing.
                If item(frmFBADataImport.htSSR("item-name")) Is Nothing OrElse item(frmFBADataImport.htSSR("item-name")) = "" Then
                    Status = 1
                Else
                    ' Caps the name at 140 characters. For example, a 200-character name keeps
                    ' characters 0 to 139, and a 30-character name is kept whole. IIf evaluates
                    ' both branches, but both are just lengths here.
                    SyohinMei = item(frmFBADataImport.htSSR("item-name")).Substring(0, IIf(Len(item(frmFBADataImport.htSSR("item-name"))) > 140, 140, Len(item(frmFBADataImport.htSSR("item-name")))))
                End If
                SyuppinId = item(frmFBADataImport.htSSR("listing-id"))
                SKU = item(frmFBADataImport.htSSR("seller-sku"))
                ' Implicit string-to-Integer conversion. "1500" gives 1500, and "1500.5" rounds to
                ' even, giving 1500. An empty or text price throws and ends the row with Status 2.
                Kakaku = item(frmFBADataImport.htSSR("price"))
                Suryo = item(frmFBADataImport.htSSR("quantity"))
                Syuppinbi = UtilSymeren.ConvertDate(item(frmFBADataImport.htSSR("open-date")))
                SyohinIDType = item(frmFBADataImport.htSSR("product-id-type"))
                Comment = item(frmFBADataImport.htSSR("item-note"))
                Condition = item(frmFBADataImport.htSSR("item-condition"))
                ' IsNumeric is checked before assigning, so a blank or text cell does not throw
                ' here and 11 is used instead. A missing lookup short-circuits, so no cell is
                ' read.
                If Not frmFBADataImport.htSSR("will-ship-internationally") Is Nothing AndAlso IsNumeric(item(frmFBADataImport.htSSR("will-ship-internationally"))) Then
                    KokugaiHassou = item(frmFBADataImport.htSSR("will-ship-internationally"))
                Else
                    KokugaiHassou = 11
                End If
                ' In this block and the next few, an absent column gives a fixed default instead
                ' of an exception. A present but empty cell is copied as-is.
                If Not frmFBADataImport.htSSR("expedited-shipping") Is Nothing Then
                    ExpeditedShipping = item(frmFBADataImport.htSSR("expedited-shipping"))
                Else
                    ExpeditedShipping = ""
                End If
                If Not frmFBADataImport.htSSR("product-id") Is Nothing Then
                    SyohinID = item(frmFBADataImport.htSSR("product-id"))
                Else
                    SyohinID = ""
                End If
                If Not frmFBADataImport.htSSR("pending-quantity") Is Nothing Then
                    ZaikoSu = item(frmFBADataImport.htSSR("pending-quantity"))
                Else
                    ZaikoSu = 0 '空白の場合0とする。
                End If
                If Not frmFBADataImport.htSSR("fulfillment-channel") Is Nothing Then
                    ' The column is trimmed because cells can carry surrounding spaces. Without
                    ' the trim, a padded value would not match an exact text comparison made later
                    ' on.
                    FullfilmentChannel = item(frmFBADataImport.htSSR("fulfillment-channel")).Trim() '値に空白が含まれている場合があるので
                Else
                    FullfilmentChannel = "DEFAULT"
                End If
                If Not frmFBADataImport.htSSR("optional-payment-type-exclusion") Is Nothing Then
                    SiyousinaiSiharaiHouhou = item(frmFBADataImport.htSSR("optional-payment-type-exclusion"))
                Else
                    SiyousinaiSiharaiHouhou = ""
                End If
                If Not frmFBADataImport.htSSR("merchant-shipping-group") Is Nothing Then
                    ShipGroup = item(frmFBADataImport.htSSR("merchant-shipping-group"))
                Else
                    ShipGroup = ""
                End If
                If Not frmFBADataImport.htSSR("BusinessPrice") Is Nothing Then
                    ' Unlike the price, an empty business price becomes 0 rather than failing the
                    ' row. Any other non-numeric text still throws and gives Status 2.
                    If item(frmFBADataImport.htSSR("BusinessPrice")) = "" Then
                        BusinessPrice = 0
                    Else
                        BusinessPrice = item(frmFBADataImport.htSSR("BusinessPrice"))
                    End If
                Else
                    BusinessPrice = 0
                End If
                ' A missing column gives "". A present cell is copied unchecked.
                If Not frmFBADataImport.htSSR("QuantityPriceType") Is Nothing Then
                    QuantityPriceType = item(frmFBADataImport.htSSR("QuantityPriceType"))
                Else
                    QuantityPriceType = ""
                End If
                ' Every bound and price from tier 1 to tier 5 follows the same pattern: an absent
                ' column or an empty cell gives 0, and any other text is converted implicitly. A
                ' non-numeric value in any tier sets Status 2 and leaves the later tiers at 0.
                If Not frmFBADataImport.htSSR("QuantityLowerBound1") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityLowerBound1")) = "" Then
                        QuantityLowerBound1 = 0
                    Else
                        QuantityLowerBound1 = item(frmFBADataImport.htSSR("QuantityLowerBound1"))
                    End If
                Else
                    QuantityLowerBound1 = 0
                End If
                If Not frmFBADataImport.htSSR("QuantityPrice1") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityPrice1")) = "" Then
                        QuantityPrice1 = 0
                    Else
                        QuantityPrice1 = item(frmFBADataImport.htSSR("QuantityPrice1"))
                    End If
                Else
                    QuantityPrice1 = 0
                End If
                '-----------------------------------------------
                If Not frmFBADataImport.htSSR("QuantityLowerBound2") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityLowerBound2")) = "" Then
                        QuantityLowerBound2 = 0
                    Else
                        QuantityLowerBound2 = item(frmFBADataImport.htSSR("QuantityLowerBound2"))
                    End If
                Else
                    QuantityLowerBound2 = 0
                End If
                If Not frmFBADataImport.htSSR("QuantityPrice2") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityPrice2")) = "" Then
                        QuantityPrice2 = 0
                    Else
                        QuantityPrice2 = item(frmFBADataImport.htSSR("QuantityPrice2"))
                    End If
                Else
                    QuantityPrice2 = 0
                End If
                '-----------------------------------------------
                If Not frmFBADataImport.htSSR("QuantityLowerBound3") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityLowerBound3")) = "" Then
                        QuantityLowerBound3 = 0
                    Else
                        QuantityLowerBound3 = item(frmFBADataImport.htSSR("QuantityLowerBound3"))
                    End If
                Else
                    QuantityLowerBound3 = 0
                End If
                If Not frmFBADataImport.htSSR("QuantityPrice3") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityPrice3")) = "" Then
                        QuantityPrice3 = 0
                    Else
                        QuantityPrice3 = item(frmFBADataImport.htSSR("QuantityPrice3"))
                    End If
                Else
                    QuantityPrice3 = 0
                End If
                '-----------------------------------------------
                If Not frmFBADataImport.htSSR("QuantityLowerBound4") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityLowerBound4")) = "" Then
                        QuantityLowerBound4 = 0
                    Else
                        QuantityLowerBound4 = item(frmFBADataImport.htSSR("QuantityLowerBound4"))
                    End If
                Else
                    QuantityLowerBound4 = 0
                End If
                If Not frmFBADataImport.htSSR("QuantityPrice4") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityPrice4")) = "" Then
                        QuantityPrice4 = 0
                    Else
                        QuantityPrice4 = item(frmFBADataImport.htSSR("QuantityPrice4"))
                    End If
                Else
                    QuantityPrice4 = 0
                End If
                '-----------------------------------------------
                If Not frmFBADataImport.htSSR("QuantityLowerBound5") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityLowerBound5")) = "" Then
                        QuantityLowerBound5 = 0
                    Else
                        QuantityLowerBound5 = item(frmFBADataImport.htSSR("QuantityLowerBound5"))
                    End If
                Else
                    QuantityLowerBound5 = 0
                End If
                If Not frmFBADataImport.htSSR("QuantityPrice5") Is Nothing Then
                    If item(frmFBADataImport.htSSR("QuantityPrice5")) = "" Then
                        QuantityPrice5 = 0
                    Else
                        QuantityPrice5 = item(frmFBADataImport.htSSR("QuantityPrice5"))
                    End If
                Else
                    QuantityPrice5 = 0
                End If
            Catch ex As Exception
                ' Catches every exception, including a missing array index and a failed
                ' conversion. Fields already set keep their values, so callers should check Status
                ' before using the record.
                Status = 2
            End Try
        End Sub

    End Class
End Namespace
