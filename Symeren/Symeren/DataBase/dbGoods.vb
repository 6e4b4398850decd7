' Reads and writes rows of the goods table through UtilSymeren.ReadDB and WriteDB, building each
' SQL statement by string concatenation and doubling single quotes in text values. Lookups by SKU
' or GoodsId turn result rows into Goods objects, and a new Goods with GoodsID 0 stands in
' whenever ReadDB returns Nothing. OrderInfoUpdate runs two SKU lookups for each ordered item and
' uses them to decide whether the item is unknown, already recorded, or must be marked as sold on
' a stock row. It raises the shared Message event for unknown items. The update and delete methods
' write a Goods back, or remove it, by its GoodsId.
Namespace Symeren.DataBase
Public Class dbGoods
#Region "イベント"
    ''' <summary>
    ''' Shared across the class, so every handler attached to it receives messages raised by any
    ''' call to OrderInfoUpdate.
    ''' </summary>
    Public Shared Event Message As EventHandler
#End Region

    ''' <summary>
    ''' 商品ID=0の時は、新規登録とする
    ''' </summary>
    ''' <param name="strSKU">SKU</param>
    ''' <remarks></remarks>
    Public Shared Function getGoodsBySKU(strSKU As String, ByVal isExhibit As Boolean) As Goods
        ' With isExhibit True only rows with Quantity > 0 are read; with False every row for the
        ' SKU is read, newest GoodsId first, so e.g. rows with GoodsId 12 and 7 yield 12 when both
        ' match.
        Dim objGoods As Goods
        Dim objDur As DataSet
        Dim strWork As String
        Dim strQuery As String
        ' Doubling quotes keeps an SKU such as O'Brien inside the SQL literal as O''Brien instead
        ' of ending it early.
        strWork = Replace(strSKU, "'", "''")

        If isExhibit Then
            strQuery = "SELECT goods.GoodsId, goods.Title, goods.SKU, goods.ExhibitDate, goods.PurchasePrice, goods.CurrentPrice, "
            strQuery += "goods.ExhibitPrice, goods.ExhibitRanking, goods.CurrentRanking, goods.[Item-condition], "
            strQuery += "goods.[Item-note], goods.[Product-id], goods.[Will-Ship-Internationally], "
            strQuery += "goods.CustomerId, goods.[Product-id-type], goods.PurchaseDay, goods.OrderMailSendDay, "
            strQuery += "goods.ExhibitId, goods.SalesPrice, goods.NotPriceChange, goods.PriceUpDate, "
            strQuery += "goods.Quantity, goods.LowPrice, goods.HighPrice, goods.Media, goods.Yobi"
            strQuery += " FROM goods where (goods.SKU = '" & strWork & "' and goods.Quantity > 0)"
        Else
            strQuery = "SELECT goods.GoodsId, goods.Title, goods.SKU, goods.ExhibitDate, goods.PurchasePrice, goods.CurrentPrice, "
            strQuery += "goods.ExhibitPrice, goods.ExhibitRanking, goods.CurrentRanking, goods.[Item-condition], "
            strQuery += "goods.[Item-note], goods.[Product-id], goods.[Will-Ship-Internationally], "
            strQuery += "goods.CustomerId, goods.[Product-id-type], goods.PurchaseDay, goods.OrderMailSendDay, "
            strQuery += "goods.ExhibitId, goods.SalesPrice, goods.NotPriceChange, goods.PriceUpDate, "
            strQuery += "goods.Quantity, goods.LowPrice, goods.HighPrice, goods.Media, goods.Yobi"
            strQuery += " FROM goods where goods.SKU = '" & strWork & "' ORDER BY goods.GoodsId DESC"
        End If

        '対象のSKU全てを抽出
        objDur = UtilSymeren.ReadDB(strQuery, "goods")
        ' A GoodsID of 0 in the result is how callers tell that nothing was read; if a DataSet
        ' comes back with zero rows, the loop below assigns nothing and the function returns
        ' Nothing.
        If Not objDur Is Nothing Then
            If objDur.Tables(0).Rows.Count = 1 Then
                objGoods = New Goods(objDur.Tables(0).Rows(0))
            Else
                '商品レコード（前方一致）
                For Each objRow As DataRow In objDur.Tables(0).Rows
                    objGoods = New Goods(objRow)
                    If objGoods.SKU = strSKU Then
                        Exit For
                    End If
                Next
            End If
        Else
            'データ新規追加時は、商品IDを0とする
            objGoods = New Goods
            objGoods.GoodsID = 0
        End If

        Return objGoods
    End Function

    ''' <summary>
    ''' SKUに対して最終在庫の商品を取得(無ければNothing)
    ''' </summary>
    ''' <param name="strSKU">SKU</param>
    ''' <remarks></remarks>
    Public Shared Function getGoodsBySKU(strSKU As String) As Goods
        Dim objGoods As Goods
        Dim objDur As DataSet
        Dim strWork As String
        Dim strQuery As String
        strWork = Replace(strSKU, "'", "''")

        '対象のSKU全てを抽出
        strQuery = "SELECT goods.GoodsId, goods.Title, goods.SKU, goods.ExhibitDate, goods.PurchasePrice, goods.CurrentPrice, "
        strQuery = strQuery & "goods.ExhibitPrice, goods.ExhibitRanking, goods.CurrentRanking, goods.[Item-condition], "
        strQuery = strQuery & "goods.[Item-note], goods.[Product-id], goods.[Will-Ship-Internationally], "
        strQuery = strQuery & "goods.CustomerId, goods.[Product-id-type], goods.PurchaseDay, goods.OrderMailSendDay, "
        strQuery = strQuery & "goods.ExhibitId, goods.SalesPrice, goods.NotPriceChange, goods.PriceUpDate, "
        strQuery = strQuery & "goods.Quantity, goods.LowPrice, goods.HighPrice, goods.Media, goods.Yobi"
        strQuery = strQuery & " FROM goods where (goods.SKU = '" & strWork & "')"
        objDur = UtilSymeren.ReadDB(strQuery, "goods")
        If Not objDur Is Nothing Then
            If objDur.Tables(0).Rows.Count = 1 Then
                objGoods = New Goods(objDur.Tables(0).Rows(0))
            Else
                '商品レコード（前方一致）
                For Each objRow As DataRow In objDur.Tables(0).Rows
                    objGoods = New Goods(objRow)
                    If objGoods.SKU = strSKU Then
                        Exit For
                    End If
                Next
            End If
        Else
            'データ新規追加時は、商品IDを0とする
            objGoods = New Goods
            objGoods.GoodsID = 0
        End If

        Return objGoods
    End Function

    ''' <summary>
    ''' Returns every row whose SKU equals the argument, and an empty list when ReadDB returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function getGoodsListBySKU(strSKU As String) As List(Of Goods)
        Dim objDur As DataSet
        Dim strWork As String
        Dim ListGoods As New List(Of Goods)
        strWork = Replace(strSKU, "'", "''")

        '対象のSKU全てを抽出
        objDur = UtilSymeren.ReadDB("SELECT goods.GoodsId, goods.Title, goods.SKU, goods.ExhibitDate, goods.PurchasePrice, goods.CurrentPrice, " &
                                     "goods.ExhibitPrice, goods.ExhibitRanking, goods.CurrentRanking, goods.[Item-condition], " &
                                     "goods.[Item-note], goods.[Product-id], goods.[Will-Ship-Internationally], " &
                                     "goods.CustomerId, goods.[Product-id-type], goods.PurchaseDay, goods.OrderMailSendDay, " &
                                     "goods.ExhibitId, goods.SalesPrice, goods.NotPriceChange, goods.PriceUpDate, " &
                                     "goods.Quantity, goods.LowPrice, goods.HighPrice, goods.Media, goods.Yobi" &
                                     " FROM goods where (goods.SKU = '" & strWork & "')", "goods")
        If Not objDur Is Nothing Then
            '商品レコード（前方一致）
            For Each objRow As DataRow In objDur.Tables(0).Rows
                ' The SQL match is rechecked here with VB string equality, so only rows that pass
                ' this comparison are added.
                Dim objGoods = New Goods(objRow)
                If objGoods.SKU = strSKU Then
                    Call ListGoods.Add(objGoods)
                End If
            Next
        End If

        Return ListGoods
    End Function

    ''' <summary>
    ''' Queries in batches of 1000 SKUs and removes each finished batch from the caller's list, so
    ''' that list is changed: with 2500 SKUs the batches are 1000, 1000 and 500, and the caller is
    ''' left holding the final 500.
    ''' </summary>
    Public Shared Function getExistSKUSetBySKU(ByVal SKUList As List(Of String)) As HashSet(Of String)
        Dim SetExistSKU As New HashSet(Of String)
        ' An empty input returns at once, which avoids sending an empty IN () list.
        If SKUList.Count = 0 Then
            Return SetExistSKU
        End If
        Dim objDur As DataSet
        Dim strWork As String
        Dim targetSKUList As List(Of String)
        Dim SKUListSplit As List(Of String) = Nothing
        Do
            If SKUList.Count > 1000 Then
                SKUListSplit = SKUList.GetRange(0, 1000)
            Else
                ' The last or only batch is the list itself rather than a copy, which is why the
                ' loop ends instead of removing it.
                SKUListSplit = SKUList
            End If
            targetSKUList = New List(Of String)
            For Each SKU In SKUListSplit
                strWork = Replace(SKU, "'", "''")
                targetSKUList.Add("'" + strWork + "'")
            Next

            '対象のSKU全てを抽出
            objDur = UtilSymeren.ReadDB("SELECT goods.SKU " &
                                         " FROM goods where (goods.SKU IN (" & String.Join(",", targetSKUList) & "))", "goods")
            If Not objDur Is Nothing Then
                '商品レコード（前方一致）
                For Each objRow As DataRow In objDur.Tables(0).Rows
                    ' The set holds SKUs as stored in the table, so a caller checks membership
                    ' against these values.
                    SetExistSKU.Add(objRow("SKU").ToString)
                Next
            End If

            If SKUList.Count > 1000 Then
                SKUList.RemoveRange(0, 1000)
            Else
                Exit Do
            End If
        Loop

        Return SetExistSKU
    End Function

    ''' <summary>
    ''' Returns the row with this GoodsId, or a new Goods with GoodsID 0 when ReadDB returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function getGoodsByID(intGoodsId As Integer) As Goods
        Dim objGoods As Goods
        Dim objDur As DataSet

        '対象のSKU全てを抽出
        objDur = UtilSymeren.ReadDB("SELECT goods.GoodsId, goods.Title, goods.SKU, goods.ExhibitDate, goods.PurchasePrice, goods.CurrentPrice, " &
                                     "goods.ExhibitPrice, goods.ExhibitRanking, goods.CurrentRanking, goods.[Item-condition], " &
                                     "goods.[Item-note], goods.[Product-id], goods.[Will-Ship-Internationally], " &
                                     "goods.CustomerId, goods.[Product-id-type], goods.PurchaseDay, goods.OrderMailSendDay, " &
                                     "goods.ExhibitId, goods.SalesPrice, goods.NotPriceChange, goods.PriceUpDate, " &
                                     "goods.Quantity, goods.LowPrice, goods.HighPrice, goods.Media, goods.Yobi" &
                                     " FROM goods WHERE (((goods.GoodsId)=" & CStr(intGoodsId) & "))", "goods")
        If Not objDur Is Nothing Then
            objGoods = New Goods(objDur.Tables(0).Rows(0))
            ' A blank or whitespace-only title is flagged through isNoTitle for callers to act on.
            If objGoods.Title.Trim = "" Then
                objGoods.isNoTitle = True
            End If
        Else
            'データ新規追加時は、商品IDを0とする
            objGoods = New Goods
            objGoods.GoodsID = 0
        End If

        Return objGoods
    End Function

    '注文発生した時の処理
    '在庫数の引落とし及び在庫が無い場合は管理外在庫として新規登録を行う
    Public Shared Function OrderInfoUpdate(Order As ReportOrder) As Boolean
        Dim isNewGoods As Boolean = False
        Dim isSold As Boolean = False
        Dim CurrentGoods, ExhibitGoods As Goods

        '購入された商品一覧に対して
        For Each Goods As OrderReportGoods In Order.OrderGoodsList
            'SKUと現在庫との整合性を取得(未在庫/在庫有時は最新の物を返す)
            'CurrentGoodsは過去に一度でも在庫があったか確認
            Dim strSKU As String = Goods.SKU
            ' Despite the names, CurrentGoods is the in-stock row (Quantity > 0) and ExhibitGoods
            ' is the newest row of any quantity for the SKU.
            CurrentGoods = getGoodsBySKU(strSKU, True)
            ExhibitGoods = getGoodsBySKU(strSKU, False)

            ' A positive cash-on-delivery shipping price on any item flags the whole order as COD.
            If Goods.CODShippingPrice > 0 Then
                Order.isCOD = True
            End If
            'CurrentGoodsに商品無し？
            If CurrentGoods.GoodsID = 0 AndAlso ExhibitGoods.GoodsID = 0 Then
                '新規商品（過去一度でも在庫管理した実績なし）の時～
                isNewGoods = isNewGoods Or True
                If ExhibitGoods.ProductId <> "" Then
                    Goods.ASIN = ExhibitGoods.ProductId
                End If
                ' Nothing is written to the database for an unknown item; the user is told only
                ' through the Message event.
                RaiseEvent Message("在庫にない商品が売れました（" + Goods.GoodsName + "）")
            ElseIf ExhibitGoods.getYobi("OrderGoodsID") = Goods.OrderGoodsID Then
                '注文商品IDが一致していたらスキップ
                isNewGoods = isSold Or isNewGoods
                Order.isSold = True
                Continue For
            ElseIf ExhibitGoods.SalesPrice = Goods.Price AndAlso
                ExhibitGoods.PurchaseDay = Order.OrderReceptDate Then
                '売値及び購入日が一致していたらスキップ
                isNewGoods = isSold Or isNewGoods
                Order.isSold = True
                Continue For
            Else
                '在庫が複数ある場合
                isNewGoods = isSold Or isNewGoods
                Dim intSaleGoodsId As Integer
                Dim strYobi As String = ""
                '重複した場合は、在庫商品の"OrderGoodsID"を変更する
                If CurrentGoods.Quantity > 1 Then
                    intSaleGoodsId = CurrentGoods.addDBbySell(Goods)
                    '注文商品IDに注文された商品IDを入れる
                    Call CurrentGoods.addYobi("OrderGoodsID", Goods.OrderGoodsID)
                    Call CurrentGoods.addYobi("SalesCount", CStr(Goods.Count))
                    strYobi = CurrentGoods.Yobi
                ElseIf CurrentGoods.GoodsID > 0 Then
                    intSaleGoodsId = CurrentGoods.GoodsID
                    '注文商品IDに注文された商品IDを入れる
                    Call CurrentGoods.addYobi("OrderGoodsID", Goods.OrderGoodsID)
                    Call CurrentGoods.addYobi("SalesCount", CStr(Goods.Count))
                    strYobi = CurrentGoods.Yobi
                ElseIf ExhibitGoods.GoodsID > 0 Then
                    intSaleGoodsId = ExhibitGoods.GoodsID
                    '注文商品IDに注文された商品IDを入れる
                    Call ExhibitGoods.addYobi("OrderGoodsID", Goods.OrderGoodsID)
                    Call ExhibitGoods.addYobi("SalesCount", CStr(Goods.Count))
                    strYobi = ExhibitGoods.Yobi
                End If
                'CurrentGoodsを更新
                UtilSymeren.WriteDB("Update goods Set " &
                                     "CustomerId = " & CStr(Order.CustomerID) &
                                     ",PurchaseDay = '" & CStr(Order.OrderReceptDate) &
                                     "',ExhibitId = '" & Replace(Goods.SyuppinID, "'", "''") &
                                     "',SalesPrice = " & CStr(Goods.Price) &
                                     ",OrderMailSendDay = '" & CStr(Order.OrderReceptDate) &
                                     "',Yobi = '" & Replace(strYobi, "'", "''") &
                                     "',Quantity = " & CStr(0) &
                                     " Where GoodsId = " & CStr(intSaleGoodsId))
                ' Lets the UI process pending messages between items during a long order.
                Call Application.DoEvents()
            End If
        Next
        ' This flag comes only from the unknown-item branch; the skip and update branches leave it
        ' as it was.
        Return isNewGoods
    End Function

    ''' <summary>
    ''' Writes every editable column of the row with this GoodsId from the Goods, so any field left
    ''' unset on the object overwrites the stored value.
    ''' </summary>
    Public Shared Sub UpdateGoods(objGoods As Goods)
        Dim strTitle As String
        Dim strComment As String
        Dim strSKU As String

        With objGoods
            'Check
            strTitle = Replace(.Title, "'", "''")
            strComment = Replace(.Comment, "'", "''")
            strSKU = Replace(.SKU, "'", "''")

            strTitle = Replace(.Title, "'", "''")

            'Update
            If Not strTitle Is Nothing Then
                ' Caps the escaped title at 140 characters; a cut can split a doubled quote, so
                ' the loop strips every trailing quote, e.g. an escaped title whose characters 140
                ' and 141 are '' would otherwise end in one unmatched quote.
                strTitle = strTitle.Substring(0, IIf(Len(strTitle) > 140, 140, Len(strTitle)))
                While strTitle.EndsWith("'")
                    strTitle = strTitle.Substring(0, Len(strTitle) - 1)
                End While
            End If

            UtilSymeren.WriteDB("UPDATE goods SET [Product-id] = '" & Replace(.ProductId, "'", "''") & "'" &
                                 ",[SKU] = '" & strSKU & "'" &
                                 ",[CurrentPrice] = " & CStr(.CurrentPrice) &
                                 ",[NotPriceChange] = " & CStr(.NotPriceChange) &
                                 ",[Title] = '" & strTitle & "'" &
                                 ",[Item-condition] = " & CStr(.Condition) &
                                 ",[Item-note] = '" & strComment & "'" &
                                 ",[PurchasePrice] = " & CStr(.PurchasePrice) &
                                 ",[Will-Ship-Internationally] = " & CStr(.OverSeaShip) &
                                 ",[Product-id-type] = " & CStr(.ProductIdType) &
                                 ",[SalesPrice] = " & CStr(.SalesPrice) &
                                 ",[ExhibitPrice] = " & CStr(.ExhibitPrice) &
                                 ",[Quantity] = " & CStr(.Quantity) &
                                 ",[HighPrice] = " & CStr(.HighPrice) &
                                 ",[LowPrice] = " & CStr(.LowPrice) &
                                 ",[Media] = '" & Replace(.Media, "'", "''") & "'" &
                                 ",[Yobi] = '" & Replace(.Yobi, "'", "''") & "'" &
                                 ",[ExhibitRanking] = " & CStr(.ExhibitRanking) &
                                 ",[ExhibitDate] = '" & CStr(.ExhibitDate) & "'" &
                                 ",[CurrentRanking] = " & CStr(.CurrentRanking) &
                                 ",[PriceUpDate] = '" & CStr(.PriceUpDate) & "'" &
                                 ",[CustomerId] = " & CStr(.CustomerID) &
                                 ",[PurchaseDay] = '" & CStr(.PurchaseDay) & "'" &
                                 ",[OrderMailSendDay] = '" & CStr(.OrderMailSendDay) & "'" &
                                 ",[ExhibitId] = '" & Replace(.ExhibitId, "'", "''") & "'" &
                                 " WHERE [GoodsId] = " & .GoodsID)
        End With
    End Sub

    ''' <summary>
    ''' Writes only the price-tracking columns, plus Yobi and ranking, leaving title, stock and sale
    ''' data untouched.
    ''' </summary>
    Public Shared Sub UpdateGoodsPriceChange(objGoods As Goods)
        With objGoods
            'Update
            UtilSymeren.WriteDB("UPDATE goods SET " &
                                 " [CurrentPrice] = " & CStr(.CurrentPrice) &
                                 ",[NotPriceChange] = " & CStr(.NotPriceChange) &
                                 ",[HighPrice] = " & CStr(.HighPrice) &
                                 ",[LowPrice] = " & CStr(.LowPrice) &
                                 ",[Yobi] = '" & Replace(.Yobi, "'", "''") & "'" &
                                 ",[CurrentRanking] = " & CStr(.CurrentRanking) &
                                 ",[PriceUpDate] = '" & CStr(.PriceUpDate) & "'" &
                                 " WHERE [GoodsId] = " & .GoodsID)

        End With
    End Sub

    ''' <summary>
    ''' Uses Access-style DELETE * syntax and removes only the row whose GoodsId matches the Goods
    ''' passed in.
    ''' </summary>
    Public Shared Sub Delete(objgoods As Goods)
        'goodsテーブルから削除
        UtilSymeren.WriteDB("Delete * From goods Where GoodsId = " & CStr(objgoods.GoodsID))
    End Sub
End Class
End Namespace
