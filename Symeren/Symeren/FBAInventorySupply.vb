Option Strict On

Imports System.IO
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Web.HttpUtility

Namespace Symeren
''' <summary>
''' Holds one inventory record for a SKU, parsed from a binary stream and then copied onto a Goods
''' object.
''' </summary>
Public Class FBAInventorySupply
    ''' <summary>
    '''  出荷中在庫となる商品のタイプの数量。この数値は、「DateTime of Availability」フィールドで指定された日に使用可能になります。
    ''' </summary>
    Public Property InStockSupplyQuantity() As Decimal
    ''' <summary>
    ''' このSKUについて、出荷中在庫および受領済み在庫も含めて在庫がある数量。
    ''' </summary>
    Public Property TotalSupplyQuantity() As Decimal

    ''' <summary>
    ''' SKUのコンディション
    ''' </summary>
    Public Property Condition() As String

    ''' <summary>
    ''' SKUのASIN。Amazon.co.jpが付与する「商品コード」のこと。
    ''' </summary>
    Public Property ASIN() As String
    ''' <summary>
    ''' SKUのFNSKU。これは、商品単位ラベルに印刷されている記事に対して一意に割り当てられるバーコードです。
    ''' </summary>
    Public Property FNSKU() As String
    ''' <summary>
    ''' 商品をよりシンプルに管理するための記事SKU、（Stock Keeping Unit: ＳＫＵ）
    ''' </summary>
    Public Property SellerSKU() As String

    ''' <summary>
    ''' Each record is a 4-byte length in the machine's byte order, followed by that many UTF-8
    ''' bytes. The text holds tab-separated fields in this order: in-stock quantity, total quantity,
    ''' condition, ASIN, FNSKU and SellerSKU. Fewer than six fields throws IndexOutOfRangeException.
    ''' The stream ends up positioned after the record, so the next call reads the following one.
    ''' </summary>
    Public Sub New(ByVal ms As IO.MemoryStream)
        Dim buf(4) As Byte
        '改行コード4byteからのデーター量を取得
        ms.Read(buf, 0, 4)
        Dim dataLength As Integer = BitConverter.ToInt32(buf, 0)
        'データーを取得
        Dim retBuf(dataLength - 1) As Byte
        ms.Read(retBuf, 0, dataLength)
        Dim documentbody As String = Encoding.UTF8.GetString(retBuf)
        Dim values As String() = documentbody.Split(ControlChars.Tab)
        Dim d1 As Decimal, d2 As Decimal
        ' A failed TryParse leaves the value at 0, so a blank or non-numeric quantity becomes 0
        ' instead of raising an error.
        Decimal.TryParse(values(0), d1)

        Me.InStockSupplyQuantity = d1

        Decimal.TryParse(values(1), d2)
        Me.TotalSupplyQuantity = d2

        Me.Condition = values(2)
        Me.ASIN = values(3)
        Me.FNSKU = values(4)
        Me.SellerSKU = values(5)
    End Sub

    ''' <summary>
    ''' WMWの商品管理に設定
    ''' </summary>
    Public Sub SetFBADataByWMW(ByVal GD As Goods, ByVal isInStock As Boolean)
        ' isInStock picks which quantity is copied. Converting Decimal to Integer rounds half to
        ' even, so 2.5 becomes 2, and a value beyond Integer range throws OverflowException.
        If isInStock Then
            GD.Quantity = CType(Me.InStockSupplyQuantity, Integer)
        Else
            GD.Quantity = CType(Me.TotalSupplyQuantity, Integer)
        End If
        GD.ProductId = Me.ASIN
        ' FNSKU has no dedicated field on Goods, so it is kept as an extra entry under the key
        ' "FNSKU".
        GD.addYobi("FNSKU", Me.FNSKU)
        GD.SKU = Me.SellerSKU
        GD.Media = "FBA"
        GD.OverSeaShip = 11
        GD.ProductIdType = 1 'ASINを設定
        ' Matching is by lowercase substring. Strings containing "used" map to 1–4, those
        ' containing "collectible" map to 5–8, and all others fall into the new branch. "verygood"
        ' is tested before "good" because it contains "good": "UsedVeryGood" gives 2, not 3. A
        ' used or collectible string that matches no grade leaves GD.Condition unchanged.
        If Me.Condition.ToLower.Contains("used") Then
            If Me.Condition.ToLower.Contains("likenew") Then
                GD.Condition = 1
            ElseIf Me.Condition.ToLower.Contains("verygood") Then
                GD.Condition = 2
            ElseIf Me.Condition.ToLower.Contains("good") Then
                GD.Condition = 3
            ElseIf Me.Condition.ToLower.Contains("acceptable") Then
                GD.Condition = 4
                ' 中古良好とする 商品詳細にAccptable Documentを入力するのを忘れない、下記商品は対象とする
            ElseIf Me.Condition.ToLower.Contains("poor") Then
                GD.Condition = 4
            ElseIf Me.Condition.ToLower.Contains("refurbished") Then
                GD.Condition = 4
            End If
        ElseIf Me.Condition.ToLower.Contains("collectible") Then
            If Me.Condition.ToLower.Contains("likenew") Then
                GD.Condition = 5
            ElseIf Me.Condition.ToLower.Contains("verygood") Then
                GD.Condition = 6
            ElseIf Me.Condition.ToLower.Contains("good") Then
                GD.Condition = 7
            ElseIf Me.Condition.ToLower.Contains("acceptable") Then
                GD.Condition = 8
                ' 中古良好とする 商品詳細にAccptable Documentを入力するのを忘れない、下記商品は対象とする
            ElseIf Me.Condition.ToLower.Contains("poor") Then
                GD.Condition = 8
            ElseIf Me.Condition.ToLower.Contains("refurbished") Then
                GD.Condition = 8
            End If
        Else
            ' Any string containing "new" maps to 11, and "refurbishedwithwarranty" maps to 4. Any
            ' other text, including "club", maps to 3, so unknown conditions still get a value.
            If Me.Condition.ToLower.Contains("new") Then
                GD.Condition = 11
            ElseIf Me.Condition.ToLower.Contains("newitem") Then
                GD.Condition = 11
            ElseIf Me.Condition.ToLower.Contains("newwithwarranty") Then
                GD.Condition = 11
            ElseIf Me.Condition.ToLower.Contains("refurbishedwithwarranty") Then
                GD.Condition = 4
            ElseIf Me.Condition.ToLower.Contains("club") Then
                GD.Condition = 3
            Else
                GD.Condition = 3
            End If
        End If


    End Sub

End Class
End Namespace
