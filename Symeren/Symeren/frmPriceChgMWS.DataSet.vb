' Builds the in-memory table and DataGrid layout for a price-change list, and supplies two helpers
' for it. createDataSet creates a DataSet named PriceChange with one table, PriceChangeTable,
' holding the product data, own and competing offers, and edit flags. It then builds a table style
' mapped to that table name and hands it and one column style per shown column to setCtrl. SetText
' applies a value to a control or collection, choosing the action from the runtime types of both
' arguments; its DataSet branch binds a grid to the same PriceChangeTable name. getCondition turns
' a Goods condition code and its Media text into a short condition label.
Imports System.ComponentModel
Imports System.Linq

Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

#Region " 初期値"
    ''' <summary>
    ''' Dispatches on the runtime types of obj and Ctrl and stops at the first matching branch, so
    ''' branch order decides the outcome when a control fits several types. Any pairing not matched
    ''' below is silently ignored.
    ''' </summary>
    Private Sub SetText(ByVal obj As Object, ByVal Ctrl As Object)
        Dim cnt As System.Windows.Forms.Control
        ' A string sent to a CheckBox only switches Enabled; it never becomes the box's caption,
        ' because this branch is tested before the generic String-to-Control one.
        If TypeOf obj Is String And TypeOf Ctrl Is CheckBox Then
            ' String.Equals compares ordinally and case-sensitively, so "disabled" or any other
            ' text enables the box.
            If "Disabled".Equals(CStr(obj)) Then
                CType(Ctrl, CheckBox).Enabled = False
            Else
                CType(Ctrl, CheckBox).Enabled = True
            End If
        ElseIf TypeOf obj Is Double And TypeOf Ctrl Is ProgressBar Then
            ' A Double sets Maximum and an Integer sets Value, so the caller picks the property by
            ' the numeric type passed. The Double is converted to Integer on assignment. A Value
            ' outside Minimum to Maximum makes ProgressBar throw ArgumentOutOfRangeException.
            CType(Ctrl, ProgressBar).Maximum = obj
        ElseIf TypeOf obj Is Integer And TypeOf Ctrl Is ProgressBar Then
            CType(Ctrl, ProgressBar).Value = obj
        ElseIf obj Is Nothing And TypeOf Ctrl Is DataColumnCollection Then
            CType(Ctrl, DataColumnCollection).Clear()
        ElseIf obj Is Nothing And TypeOf Ctrl Is DataRowCollection Then
            CType(Ctrl, DataRowCollection).Clear()
        ElseIf obj Is Nothing And TypeOf Ctrl Is DataTableCollection Then
            CType(Ctrl, DataTableCollection).Clear()
        ElseIf TypeOf obj Is Cursor And TypeOf Ctrl Is Form Then
            CType(Ctrl, Form).Cursor = obj
        ElseIf TypeOf obj Is String And TypeOf Ctrl Is Form Then
            CType(Ctrl, Form).Text = obj
        ElseIf TypeOf obj Is String And TypeOf Ctrl Is Control Then
            Ctrl.Text = obj
        ElseIf TypeOf obj Is Integer And TypeOf Ctrl Is Control Then
            Ctrl.Text = obj
        ElseIf TypeOf obj Is Double And TypeOf Ctrl Is Control Then
            Ctrl.Text = obj
        ElseIf TypeOf obj Is Image And TypeOf Ctrl Is PictureBox Then
            CType(Ctrl, PictureBox).Image = obj
        ElseIf TypeOf obj Is System.Drawing.Color And TypeOf Ctrl Is Control Then
            Ctrl.ForeColor = CType(obj, System.Drawing.Color)
        ElseIf obj Is Nothing And TypeOf Ctrl Is TextBox Then
            CType(Ctrl, TextBox).Focus()
        ElseIf TypeOf obj Is Boolean And TypeOf Ctrl Is Button Then
            CType(Ctrl, Button).Enabled = obj
        ElseIf TypeOf Ctrl Is Cursor Then
            cnt = Me
            cnt.Cursor = obj
        ElseIf TypeOf obj Is DataGridTableStyle And TypeOf Ctrl Is DataGrid Then
            CType(Ctrl, DataGrid).TableStyles.Add(obj)
        ElseIf TypeOf obj Is DataSet And TypeOf Ctrl Is DataGrid Then
            ' The data member name is fixed to PriceChangeTable, the table created in
            ' createDataSet, so a DataSet without a table of that name cannot be bound here.
            CType(Ctrl, DataGrid).SetDataBinding(obj, "PriceChangeTable")
        ElseIf TypeOf obj Is DataGridColumnStyle And TypeOf Ctrl Is DataGridTableStyle Then
            CType(Ctrl, DataGridTableStyle).GridColumnStyles.Add(obj)
        ElseIf TypeOf obj Is DataView And TypeOf Ctrl Is DataGrid Then
            ' A DataView is assigned as the whole DataSource, with no data member name.
            CType(Ctrl, DataGrid).DataSource = obj
        ElseIf obj Is Nothing And TypeOf Ctrl Is GridTableStylesCollection Then
            CType(Ctrl, GridTableStylesCollection).Clear()
        ElseIf TypeOf obj Is Boolean And TypeOf Ctrl Is CheckBox Then
            CType(Ctrl, CheckBox).Checked = obj
        End If
    End Sub
    ''' <summary>
    ''' Creates new dtSet and dtTbl objects on each call, so earlier references to them no longer
    ''' point at the grid's current data. The table name used here is the one that SetText's DataSet
    ''' branch and the table style's MappingName depend on.
    ''' </summary>
    Private Sub createDataSet()
        dtSet = New System.Data.DataSet("PriceChange")
        dtTbl = dtSet.Tables.Add("PriceChangeTable")
        ' An unqualified type name is looked up only in the calling assembly and mscorlib. Goods
        ' must therefore stay in this assembly under the Symeren namespace.
        dtTbl.Columns.Add("goods", System.Type.GetType("Symeren.Goods"))
        ' Each column is typed through Type.GetType, so the string name must be an exact CLR type
        ' name for the column to get that type.
        dtTbl.Columns.Add("title", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("Product-id", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("SKU", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("condition", System.Type.GetType("System.String"))
        ' Int32 columns such as ranking and the price columns hold numbers, so they sort and
        ' compare numerically.
        dtTbl.Columns.Add("ranking", System.Type.GetType("System.Int32"))

        dtTbl.Columns.Add("quantity", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("anyquantity", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("HighPrice", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("LowPrice", System.Type.GetType("System.Int32"))
        ' NotPriceChange and Delite are Boolean and are shown through DataGridBoolColumn styles
        ' below.
        dtTbl.Columns.Add("NotPriceChange", System.Type.GetType("System.Boolean"))

        dtTbl.Columns.Add("beforePrice", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("afterPrice", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("diff", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("shippingPrice", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("Longterm", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("NoCompare", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("SiirePrice", System.Type.GetType("System.Int32"))

        dtTbl.Columns.Add("Delite", System.Type.GetType("System.Boolean"))
        dtTbl.Columns.Add("NewCart", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("UsedCart", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("cond1", System.Type.GetType("System.String"))
        ' The competitor condN and priceN columns are strings, so they sort as text: "900" comes
        ' after "1200".
        dtTbl.Columns.Add("price1", System.Type.GetType("System.String"))

        dtTbl.Columns.Add("cond2", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("price2", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("cond3", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("price3", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("cond4", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("price4", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("cond5", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("price5", System.Type.GetType("System.String"))
        Dim GrdTblStyle As New DataGridTableStyle()
        With GrdTblStyle
            ' The MappingName must match the table name given above; a style that maps to no table
            ' is not applied, and the grid then generates its own default columns.
            .MappingName = "PriceChangeTable"
        End With
        ' The table style is handed over before any column style is added. The later column styles
        ' are added to this same object, so they still reach the grid's style.
        setCtrl(GrdTblStyle, DataGrid1)

        Dim goodsStyle As New DataGridTextBoxColumn()
        Dim titleStyle As New DataGridTextBoxColumn()
        Dim productIdStyle As New DataGridTextBoxColumn()
        Dim skuStyle As New DataGridTextBoxColumn()
        Dim conditionStyle As New DataGridTextBoxColumn()
        Dim ranKingStyle As New DataGridTextBoxColumn()
        Dim anyQuantityStyle As New DataGridTextBoxColumn()
        Dim quantityStyle As New DataGridTextBoxColumn()
        Dim highPriceStyle As New DataGridTextBoxColumn()
        Dim lowPriceStyle As New DataGridTextBoxColumn()
        Dim NotPriceChangeStyle As New DataGridBoolColumn()
        Dim beforePriceStyle As New DataGridTextBoxColumn()
        Dim afterPriceStyle As New DataGridTextBoxColumn()
        Dim DiffStyle As New DataGridTextBoxColumn()
        Dim shippingPriceStyle As New DataGridTextBoxColumn()
        Dim LongtermStyle As New DataGridTextBoxColumn()
        Dim NoCompareStyle As New DataGridTextBoxColumn()
        Dim SiirePriceStyle As New DataGridTextBoxColumn()
        Dim DeliteStyle As New DataGridBoolColumn()
        Dim NewCartStyle As New DataGridTextBoxColumn()
        Dim UsedCartStyle As New DataGridTextBoxColumn()

        Dim cond1Style As New DataGridTextBoxColumn()
        Dim price1Style As New DataGridTextBoxColumn()
        Dim cond2Style As New DataGridTextBoxColumn()
        Dim price2Style As New DataGridTextBoxColumn()
        Dim cond3Style As New DataGridTextBoxColumn()
        Dim price3Style As New DataGridTextBoxColumn()
        Dim cond4Style As New DataGridTextBoxColumn()
        Dim price4Style As New DataGridTextBoxColumn()
        Dim cond5Style As New DataGridTextBoxColumn()
        Dim price5Style As New DataGridTextBoxColumn()

        With goodsStyle
            .MappingName = "goods"
            .HeaderText = "goods"
            ' A width of 0 hides the goods column while each row still carries its Goods object.
            .Width = 0
            setCtrl(goodsStyle, GrdTblStyle)
        End With
        With titleStyle
            .MappingName = "title"
            .HeaderText = "タイトル"
            .Width = 120
            ' BackColor belongs to the whole table style, so every row gets this grey even though
            ' it is set inside the title block.
            GrdTblStyle.BackColor = Color.FromArgb(220, 220, 220)
            setCtrl(titleStyle, GrdTblStyle)
            ' ReadOnly is set after setCtrl, but the style object is the same reference, so the
            ' change still applies.
            .ReadOnly = True
        End With
        With productIdStyle
            .MappingName = "Product-id"
            .HeaderText = "ASIN"
            .Width = 100
            setCtrl(productIdStyle, GrdTblStyle)
            .ReadOnly = True
        End With

        With skuStyle
            .MappingName = "SKU"
            .HeaderText = "SKU"
            .Width = 110
            setCtrl(skuStyle, GrdTblStyle)
            .ReadOnly = True
        End With
        With conditionStyle
            .MappingName = "condition"
            .HeaderText = "自ｺﾝﾃﾞｨｼｮﾝ"
            .Width = 55
            setCtrl(conditionStyle, GrdTblStyle)
            .ReadOnly = True
        End With
        With ranKingStyle
            .MappingName = "ranking"
            .HeaderText = "ランク"
            ' The width comes from GetWidth, called with the column's mapping name and the grid
            ' font size, instead of a fixed pixel value.
            .Width = GetWidth(ranKingStyle.MappingName, Parameters.DataGridFontSize, 0)
            .Alignment = HorizontalAlignment.Right
            setCtrl(ranKingStyle, GrdTblStyle)
            .ReadOnly = True
        End With

        ' quantity is added before anyquantity although anyQuantityStyle is declared first; the
        ' order of the setCtrl calls sets the column order.
        With quantityStyle
            .MappingName = "quantity"
            .HeaderText = "在数"
            .Width = 40
            .Alignment = HorizontalAlignment.Right
            setCtrl(quantityStyle, GrdTblStyle)
            .ReadOnly = True
        End With
        With anyQuantityStyle
            .MappingName = "anyquantity"
            .HeaderText = "出数"
            .Width = 40
            .Alignment = HorizontalAlignment.Right
            setCtrl(anyQuantityStyle, GrdTblStyle)
            .ReadOnly = True
        End With

        With highPriceStyle
            .MappingName = "HighPrice"
            .HeaderText = "上限"
            .Width = GetWidth(highPriceStyle.MappingName, Parameters.DataGridFontSize, 0)
            .Alignment = HorizontalAlignment.Right
            ' HighPrice, LowPrice, beforePrice, diff and shippingPrice never set ReadOnly, so they
            ' keep the default and stay editable, like afterPrice, which sets it to False
            ' explicitly.
            setCtrl(highPriceStyle, GrdTblStyle)
        End With
        With lowPriceStyle
            .MappingName = "LowPrice"
            .HeaderText = "下限"
            .Width = GetWidth(lowPriceStyle.MappingName, Parameters.DataGridFontSize, 0)
            .Alignment = HorizontalAlignment.Right
            setCtrl(lowPriceStyle, GrdTblStyle)
        End With
        With NotPriceChangeStyle
            .MappingName = "NotPriceChange"
            .HeaderText = "価最除"
            .Width = 45
            ' AllowNull False limits the check box to checked or unchecked, with no third, null
            ' state.
            .AllowNull = False
            setCtrl(NotPriceChangeStyle, GrdTblStyle)
        End With
        With beforePriceStyle
            .MappingName = "beforePrice"
            .HeaderText = "改前"
            .Width = GetWidth(beforePriceStyle.MappingName, Parameters.DataGridFontSize, 0)
            .Alignment = HorizontalAlignment.Right
            setCtrl(beforePriceStyle, GrdTblStyle)
        End With
        With afterPriceStyle
            .MappingName = "afterPrice"
            .HeaderText = "改後"
            .ReadOnly = False
            .Width = GetWidth(afterPriceStyle.MappingName, Parameters.DataGridFontSize, 0)
            .Alignment = HorizontalAlignment.Right
            setCtrl(afterPriceStyle, GrdTblStyle)
        End With

        With DiffStyle
            .MappingName = "diff"
            .HeaderText = "差"
            .Width = GetWidth(DiffStyle.MappingName, Parameters.DataGridFontSize, 0)
            .Alignment = HorizontalAlignment.Right
            setCtrl(DiffStyle, GrdTblStyle)
        End With

        With shippingPriceStyle
            .MappingName = "shippingPrice"
            .HeaderText = "送料"
            .Width = 50
            .Alignment = HorizontalAlignment.Right
            setCtrl(shippingPriceStyle, GrdTblStyle)
        End With
        With LongtermStyle
            .MappingName = "Longterm"
            .HeaderText = "長保"
            .ReadOnly = False
            .Width = 30
            setCtrl(LongtermStyle, GrdTblStyle)
            ' ReadOnly was set to False above and is overridden here, so Longterm ends up
            ' read-only; NoCompare follows the same pattern.
            .ReadOnly = True
        End With
        With NoCompareStyle
            .MappingName = "NoCompare"
            .HeaderText = "比無"
            .ReadOnly = False
            .Width = 30
            setCtrl(NoCompareStyle, GrdTblStyle)
            .ReadOnly = True
        End With
        With SiirePriceStyle
            .MappingName = "SiirePrice"
            .HeaderText = "仕入"
            .Width = 50
            .Alignment = HorizontalAlignment.Right
            setCtrl(SiirePriceStyle, GrdTblStyle)
            .ReadOnly = True
        End With
        With DeliteStyle
            .MappingName = "Delite"
            .HeaderText = "削除"
            .Width = 50
            .AllowNull = False
            ' Delite has no ReadOnly setting, so it stays editable as a two-state check box.
            setCtrl(DeliteStyle, GrdTblStyle)
        End With

        With NewCartStyle
            .MappingName = "NewCart"
            .HeaderText = "新品Cart"
            .Width = GetWidth(NewCartStyle.MappingName, Parameters.DataGridFontSize, 0)
            setCtrl(NewCartStyle, GrdTblStyle)
            .ReadOnly = True
        End With
        With UsedCartStyle
            .MappingName = "UsedCart"
            .HeaderText = "中古Cart"
            .Width = 70
            setCtrl(UsedCartStyle, GrdTblStyle)
            .ReadOnly = True
        End With
        With cond1Style
            .MappingName = "cond1"
            .HeaderText = "他1ｺﾝﾃﾞｨｼｮﾝ"
            .Width = 60
            setCtrl(cond1Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With price1Style
            .MappingName = "price1"
            .HeaderText = "他1価格"
            .Width = GetWidth(price1Style.MappingName, Parameters.DataGridFontSize, 0)
            setCtrl(price1Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With cond2Style
            .MappingName = "cond2"
            .HeaderText = "他2ｺﾝﾃﾞｨｼｮﾝ"
            .Width = 60
            setCtrl(cond2Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With price2Style
            .MappingName = "price2"
            .HeaderText = "他2価格"
            .Width = GetWidth(price2Style.MappingName, Parameters.DataGridFontSize, 0)
            setCtrl(price2Style, GrdTblStyle)
            .ReadOnly = True
        End With

        With cond3Style
            .MappingName = "cond3"
            .HeaderText = "他3ｺﾝﾃﾞｨｼｮﾝ"
            .Width = 60
            setCtrl(cond3Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With price3Style
            .MappingName = "price3"
            .HeaderText = "他3価格"
            .Width = GetWidth(price3Style.MappingName, Parameters.DataGridFontSize, 0)
            setCtrl(price3Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With cond4Style
            .MappingName = "cond4"
            .HeaderText = "他4ｺﾝﾃﾞｨｼｮﾝ"
            .Width = 60
            setCtrl(cond4Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With price4Style
            .MappingName = "price4"
            .HeaderText = "他4価格"
            .Width = GetWidth(price4Style.MappingName, Parameters.DataGridFontSize, 0)
            setCtrl(price4Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With cond5Style
            .MappingName = "cond5"
            .HeaderText = "他5ｺﾝﾃﾞｨｼｮﾝ"
            .Width = 60
            setCtrl(cond5Style, GrdTblStyle)
            .ReadOnly = True
        End With
        With price5Style
            .MappingName = "price5"
            .HeaderText = "他5価格"
            .Width = GetWidth(price5Style.MappingName, Parameters.DataGridFontSize, 0)
            setCtrl(price5Style, GrdTblStyle)
            .ReadOnly = True
        End With
    End Sub
    ''' <summary>
    ''' Shared: works only from its argument and reads no form state.
    ''' </summary>
    Private Shared Function getCondition(GD As Goods) As String
        Select Case GD.Condition
            Case 1
                getCondition = "Uほ新"
            Case 2
                getCondition = "U非良"
            Case 3
                getCondition = "U良"
            Case 4
                getCondition = "U可"
            Case 5
                getCondition = "Cほ新"
            Case 6
                getCondition = "C非良"
            Case 7
                getCondition = "C良"
            Case 8
                getCondition = "C可"
            Case 11
                getCondition = "新品"
            Case 0
                getCondition = "可"
        End Select
        ' The IsNothing test keeps a Goods without Media from throwing. Contains is
        ' case-sensitive, so only the upper-case text "FBA" adds the suffix.
        If (Not IsNothing(GD.Media)) AndAlso GD.Media.Contains("FBA") Then
            ' Example: Condition 3 with Media containing "FBA" gives "U良F". An unlisted code gives
            ' just "F", because Nothing concatenates as an empty string.
            getCondition = getCondition & "F"
        End If
    End Function
#End Region

End Class
End Namespace
