' Turns one split row of an FBA inventory report into typed fields and a numeric condition code,
' then lets setFBAReport copy that row onto a Goods object. The constructor must run first, since
' setFBAReport only reads the fields it parsed.
Namespace Symeren
Class FBAReport
    Public SKU As String
    Public FNSKU As String
    Public ASIN As String
    Public Condition As String
    Public Warehouse As String
    Public Quantity As Integer
    Public intCondition As Integer


    ''' <summary>
    ''' Fields are read by position, so items needs five entries, or six when the warehouse is
    ''' filled, and an empty warehouse counts as one unit. Lowercasing makes the substring tests
    ''' below ignore case, e.g. "UsedVeryGood" becomes "usedverygood".
    ''' </summary>
    Public Sub New(ByVal items() As String)
        SKU = items(0)
        FNSKU = items(1)
        ASIN = items(2)
        Condition = items(3).Trim.ToLower
        Warehouse = items(4)
        If Warehouse = "" Then
            Quantity = 1
        Else
            Quantity = CInt(items(5))
        End If

        If Condition.Contains("used") Then
            If Condition.Contains("likenew") Then
                intCondition = 1
            ElseIf Condition.Contains("verygood") Then
                intCondition = 2
            ElseIf Condition.Contains("good") Then
                intCondition = 3
            ElseIf Condition.Contains("acceptable") Then
                intCondition = 4
            ElseIf Condition.Contains("poor") Then
                intCondition = 4
            ElseIf Condition.Contains("refurbished") Then
                intCondition = 4
            End If
        ElseIf Condition.Contains("collectible") Then
            If Condition.Contains("likenew") Then
                intCondition = 5
            ElseIf Condition.Contains("verygood") Then
                intCondition = 6
            ElseIf Condition.Contains("good") Then
                intCondition = 7
            ElseIf Condition.Contains("acceptable") Then
                intCondition = 8
            ElseIf Condition.Contains("poor") Then
                intCondition = 4
            ElseIf Condition.Contains("refurbished") Then
                intCondition = 4
            End If
        Else '商品の状態が該当しない場合

            If Condition.Contains("new") Then
                ' 例） new item, new with warranty 
                intCondition = 11
            ElseIf Condition.Contains("newitem") Then
                ' 例） new item, new with warranty 
                intCondition = 11
            ElseIf Condition.Contains("newwithwarranty") Then
                ' 例） new item, new with warranty 
                intCondition = 11
            ElseIf Condition.Contains("refurbishedwithwarranty") Then
                ' 例） refurbished with warranty
                intCondition = 4
            ElseIf Condition.Contains("club") Then
                ' 例）GOLD BOX  ☆
                intCondition = 3
            Else
                intCondition = 3
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes into the Goods passed in and returns that same instance. OverSeaShip 11 is the same
    ''' value SyosaiReport uses when the international-shipping column is absent.
    ''' </summary>
    Public Shared Function setFBAReport(ByVal GD As Goods,
                                        ByVal FR As FBAReport) As Goods
        GD.SKU = FR.SKU
        GD.ProductId = FR.ASIN
        GD.ProductIdType = 1
        GD.Condition = FR.intCondition
        GD.Quantity = FR.Quantity
        GD.addYobi("FNSKU", FR.FNSKU)
        GD.Media = "FBA"
        GD.OverSeaShip = 11
        Return GD
    End Function
End Class
End Namespace
