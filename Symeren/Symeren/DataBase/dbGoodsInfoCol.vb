' Holds an in-memory list of goods records being entered and writes them to the database. A cursor
' (intNow) is moved by add, Clear and the first, previous, next and last navigators. add replaces
' the record at the cursor, or appends when the cursor is unset or past the end. CheckSKU compares
' a SKU against every record except the one under the cursor. Save inserts each record into
' GoodsInfo, while exhibit builds Goods objects for an optional upload file and then inserts each
' record into goods. Text values are quoted for SQL by doubling single quotes, and dates are
' written as today's date in yyyy/MM/dd form.
Option Compare Text
Imports System.Drawing.Design
Imports System.IO
Imports System.Security.Cryptography
Namespace Symeren.DataBase
    Public Class dbGoodsInfoCol
        ''' <summary>
        ''' Shared, so the list belongs to the class rather than to an instance: every New()
        ''' replaces it, and all instances read and write the same records.
        ''' </summary>
        Private Shared GoodsInfoList As List(Of GoodsInfo)
        ''' <summary>
        ''' -1 means no position yet; add and Clear set it to Count, one past the last index, so
        ''' that the next add appends.
        ''' </summary>
        Private intNow As Integer                               '現在のカレントレコードNo
        Public Sub New()
            GoodsInfoList = New List(Of GoodsInfo)
            intNow = -1
        End Sub
        ''' <summary>
        ''' Highest valid index, or -1 when the list is empty; add compares the cursor with it.
        ''' </summary>
        Public ReadOnly Property MaxRecNo As Integer
            Get
                Return GoodsInfoList.Count - 1
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return GoodsInfoList.Count
            End Get
        End Property

        Public ReadOnly Property CurrentPos As Integer
            Get
                Return intNow
            End Get
        End Property

        '----------------------------------------------------------------------------
        ' ARGUMENT  : GoodsInfo:     GoodsInfo型のクラスオブジェクト
        '----------------------------------------------------------------------------
        Public Sub add(ByVal GoodsInfo As GoodsInfo)

            ' Appends when there is no position yet (-1) or the cursor is past the last index, and
            ' otherwise replaces the record in place. Example: with 3 records and intNow = 1 the
            ' record at index 1 is replaced; with intNow = 3 the new record is appended and intNow
            ' becomes 4.
            If intNow > MaxRecNo Or intNow = -1 Then
                GoodsInfoList.Add(GoodsInfo)
                ' The cursor is left at Count, not at the new record's index, so repeated add
                ' calls keep appending until a navigator moves the cursor back into range.
                intNow = GoodsInfoList.Count
            Else
                ' RemoveAt followed by Insert at the same index keeps the order of the other
                ' records.
                GoodsInfoList.RemoveAt(intNow)
                GoodsInfoList.Insert(intNow, GoodsInfo)
            End If
        End Sub

        ''' <summary>
        ''' Writes one INSERT into GoodsInfo per record, in list order, through WriteDB; the list
        ''' itself is left unchanged.
        ''' </summary>
        Public Sub Save()
            Dim myGoodsInfo As GoodsInfo
            Dim myGoodsRegist As GoodsRegist
            Dim strSQL As String

            For Each myGoodsInfo In GoodsInfoList
                myGoodsRegist = myGoodsInfo.GoodsRegist
                ' Text fields are quoted by doubling single quotes, so a title Tom's becomes
                ' 'Tom''s' inside the statement; numeric fields are concatenated without quotes.
                Dim strTitle As String = Replace(myGoodsInfo.GoodsOutline.Title, "'", "''")
                Dim strSKU As String = Replace(myGoodsRegist.SKU, "'", "''")
                Dim strComment As String = Replace(myGoodsRegist.Comment, "'", "''")

                strSQL = "Insert Into GoodsInfo (ProductId,Title,ExhibitPrice,SKU,[Item-condition],Coment,"
                strSQL = strSQL & "PurchasePrice,Quantity,AbroadShipping,CurrentPrice,ExhibitRanking,"
                strSQL = strSQL & "ExhibitQuantity,ExhibitDate,ProductIdType,NotPriceChange,PriceUpDate,HighPrice,LowPrice,Yobi,Media)"

                strSQL = strSQL & " Values ('" & Replace(CStr(myGoodsRegist.ProductId), "'", "''") & "',"
                strSQL = strSQL & "'" & strTitle & "',"
                strSQL = strSQL & myGoodsRegist.ExhibitPrice & ","
                strSQL = strSQL & "'" & strSKU & "',"
                strSQL = strSQL & myGoodsRegist.Condition & ","
                strSQL = strSQL & "'" & strComment & "',"
                strSQL = strSQL & CStr(myGoodsRegist.PurchasePrice) & ","
                strSQL = strSQL & CStr(myGoodsRegist.Quantity) & ","
                strSQL = strSQL & CStr(myGoodsRegist.AbroadShipping) & ","
                ' The CurrentPrice column receives ExhibitPrice, and ExhibitQuantity two lines
                ' down receives Quantity.
                strSQL = strSQL & myGoodsRegist.ExhibitPrice & ","
                strSQL = strSQL & myGoodsRegist.ExhibitRanking & ","
                strSQL = strSQL & myGoodsRegist.Quantity & ","
                ' ExhibitDate and PriceUpDate are both stamped with today's date as a quoted
                ' yyyy/MM/dd string, not taken from the record.
                strSQL = strSQL & "'" & Format(Now(), "yyyy/MM/dd") & "',"
                strSQL = strSQL & CStr(myGoodsRegist.ProuctIdType) & ","
                strSQL = strSQL & CStr(myGoodsRegist.NotPriceChange) & ","
                strSQL = strSQL & "'" & Format(Now(), "yyyy/MM/dd") & "',"
                strSQL = strSQL & CStr(myGoodsRegist.HighPrice) & ","
                strSQL = strSQL & CStr(myGoodsRegist.LowPrice) & ","
                strSQL = strSQL & "'" & Replace(CStr(myGoodsRegist.Yobi), "'", "''") & "',"
                strSQL = strSQL & "'" & Replace(CStr(myGoodsRegist.Media), "'", "''") & "')"

                WriteDB(strSQL)
            Next
        End Sub

        ''' <summary>
        ''' Returns True when a record other than the one under the cursor has exactly this SKU;
        ''' with no match the loop ends and the function returns the Boolean default, False.
        ''' CompareMethod.Binary makes the test case-sensitive even though the file sets Option
        ''' Compare Text, so ABC and abc count as different SKUs.
        ''' </summary>
        Public Function CheckSKU(ByVal SKU As String) As Boolean
            Dim intNowLop As Integer
            For intNowLop = 0 To GoodsInfoList.Count - 1
                ' The intNowLop <> intNow test lets the record being edited keep its own SKU
                ' without being reported as a duplicate.
                If StrComp(GoodsInfoList(intNowLop).GoodsRegist.SKU, SKU, CompareMethod.Binary) = 0 And intNowLop <> intNow Then
                    Return True
                End If
            Next
        End Function
        ''' <summary>
        ''' Makes two passes over the same list: the first builds Goods objects for the optional
        ''' upload, and the second inserts every record into the goods table whether or not an
        ''' upload happened.
        ''' </summary>
        Public Sub exhibit(Frm As Form, isUpload As Boolean, isFBA As Boolean)
            Dim strSQL As String
            Dim myGoodsInfo As GoodsInfo
            Dim myGoodsRegist As GoodsRegist
            Dim myGoodsIOutline As GoodsOutline
            Dim myGoods As Goods
            Dim goodsCol As New List(Of Goods)
            Dim strTitle As String
            Dim strCommnet As String

            For Each myGoodsInfo In GoodsInfoList
                myGoodsRegist = myGoodsInfo.GoodsRegist
                strTitle = myGoodsInfo.GoodsOutline.Title
                ' Line breaks (CRLF, LF, CR) and tabs are removed from the comment only for the
                ' uploaded copy; the goods INSERT below still uses the unstripped comment.
                strCommnet = Replace(myGoodsRegist.Comment, vbCrLf, "")
                strCommnet = Replace(strCommnet, vbLf, "")
                strCommnet = Replace(strCommnet, vbCr, "")
                strCommnet = Replace(strCommnet, vbTab, "")
                myGoods = New Goods
                myGoods.ProductId = myGoodsRegist.ProductId
                myGoods.Title = strTitle
                myGoods.ExhibitPrice = myGoodsRegist.ExhibitPrice
                myGoods.SKU = myGoodsRegist.SKU
                myGoods.Condition = myGoodsRegist.Condition
                myGoods.Comment = strCommnet
                myGoods.PurchasePrice = myGoodsRegist.PurchasePrice
                myGoods.OverSeaShip = myGoodsRegist.AbroadShipping
                myGoods.CurrentPrice = myGoodsRegist.CurrentPrice
                myGoods.CurrentRanking = myGoodsRegist.ExhibitRanking
                myGoods.ExhibitDate = myGoodsRegist.ExhibitDate
                myGoods.ProductIdType = myGoodsRegist.ProuctIdType
                ' When PriceUpDate holds DBNull, today's date string is used instead, and CDate
                ' turns whichever value IIf picks into a Date.
                myGoods.PriceUpDate = CDate(IIf(IsDBNull(myGoodsRegist.PriceUpDate), Format(Now(), "yyyy/MM/dd"), myGoodsRegist.PriceUpDate))
                myGoods.Quantity = myGoodsRegist.Quantity
                myGoods.LowPrice = myGoodsRegist.LowPrice
                myGoods.HighPrice = myGoodsRegist.HighPrice
                myGoods.Yobi = myGoodsRegist.Yobi
                myGoods.Media = myGoodsRegist.Media
                myGoods.ShipGroup = myGoodsRegist.ShipGroup
                myGoods.batteries_required = myGoodsRegist.batteries_required
                myGoods.are_batteries_included = myGoodsRegist.are_batteries_included
                myGoods.battery_cell_composition = myGoodsRegist.battery_cell_composition
                myGoods.battery_type = myGoodsRegist.battery_type
                myGoods.number_of_batteries = myGoodsRegist.number_of_batteries
                myGoods.battery_weight = myGoodsRegist.battery_weight
                myGoods.number_of_lithium_ion_cells = myGoodsRegist.number_of_lithium_ion_cells
                myGoods.number_of_lithium_metal_cells = myGoodsRegist.number_of_lithium_metal_cells
                myGoods.lithium_battery_packaging = myGoodsRegist.lithium_battery_packaging
                myGoods.lithium_battery_energy_content = myGoodsRegist.lithium_battery_energy_content
                myGoods.lithium_battery_weight = myGoodsRegist.lithium_battery_weight
                myGoods.supplier_declared_dg_hz_regulation = myGoodsRegist.supplier_declared_dg_hz_regulation
                myGoods.hazmat_united_nations_regulatory_id = myGoodsRegist.hazmat_united_nations_regulatory_id
                myGoods.safety_data_sheet_url = myGoodsRegist.safety_data_sheet_url
                myGoods.item_weight = myGoodsRegist.item_weight
                myGoods.item_volume = myGoodsRegist.item_volume
                myGoods.flash_point = myGoodsRegist.flash_point
                myGoods.ghs_classification_class = myGoodsRegist.ghs_classification_class
                myGoods.item_weight_unit_of_measure = myGoodsRegist.item_weight_unit_of_measure
                myGoods.item_volume_unit_of_measure = myGoodsRegist.item_volume_unit_of_measure
                myGoods.lithium_battery_energy_content_unit_of_measure = myGoodsRegist.lithium_battery_energy_content_unit_of_measure
                myGoods.lithium_battery_weight_unit_of_measure = myGoodsRegist.lithium_battery_weight_unit_of_measure
                myGoods.battery_weight_unit_of_measure = myGoodsRegist.battery_weight_unit_of_measure
                goodsCol.Add(myGoods)

            Next
            ' The upload file is written and then backed up only when isUpload is set; isFBA is
            ' passed to both calls.
            If isUpload Then
                Call UtilSymeren.ExhibitUpload(goodsCol, "EntryGoods.txt", isFBA)
                Call UtilSymeren.FileBackup("EntryGoods.txt", "", isFBA, "EntryGoods_Log")
            End If
            For Each myGoodsInfo In GoodsInfoList
                myGoodsRegist = myGoodsInfo.GoodsRegist
                myGoodsIOutline = myGoodsInfo.GoodsOutline
                Dim strTitle100 As String = myGoodsIOutline.Title
                ' Titles are cut to 100 characters before single quotes are doubled, so the limit
                ' applies to the raw title.
                If strTitle100.Length > 100 Then
                    strTitle100 = strTitle100.Substring(0, 100)
                End If
                strTitle100 = Replace(strTitle100, "'", "''")
                Dim strSKU As String = Replace(myGoodsRegist.SKU, "'", "''")
                Dim strComment As String = Replace(myGoodsRegist.Comment, "'", "''")
                ' For FBA records, Quantity is set to 0 on the stored GoodsRegist itself, so the
                ' change stays in the list after this method returns.
                If myGoodsRegist.isFBA Then myGoodsRegist.Quantity = 0

                strSQL = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
                strSQL = strSQL & "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
                strSQL = strSQL & "[Product-id-type],[NotPriceChange],[PriceUpDate],[LowPrice],[HighPrice],[Yobi],[Quantity],[Media])"

                strSQL = strSQL & " Values ('" & strTitle100 & "',"
                strSQL = strSQL & "'" & strSKU & "',"
                strSQL = strSQL & "'" & Format(Now(), "yyyy/MM/dd") & "',"
                strSQL = strSQL & CStr(myGoodsRegist.PurchasePrice) & ","
                strSQL = strSQL & CStr(myGoodsRegist.CurrentPrice) & ","
                strSQL = strSQL & CStr(myGoodsRegist.ExhibitPrice) & ","
                strSQL = strSQL & CStr(myGoodsRegist.ExhibitRanking) & ","
                ' ExhibitRanking fills both the ExhibitRanking and the CurrentRanking columns.
                strSQL = strSQL & CStr(myGoodsRegist.ExhibitRanking) & ","
                strSQL = strSQL & CStr(myGoodsRegist.Condition) & ","
                strSQL = strSQL & "'" & strComment & "',"
                strSQL = strSQL & "'" & Replace(CStr(myGoodsRegist.ProductId), "'", "''") & "',"
                strSQL = strSQL & CStr(myGoodsRegist.AbroadShipping) & ","
                strSQL = strSQL & CStr(myGoodsRegist.ProuctIdType) & ","
                strSQL = strSQL & CStr(myGoodsRegist.NotPriceChange) & ","
                ' PriceUpDate is written as text from the stored value, whereas Save stamps
                ' today's date instead.
                strSQL = strSQL & "'" & Replace(CStr(myGoodsRegist.PriceUpDate), "'", "''") & "',"
                strSQL = strSQL & CStr(myGoodsRegist.LowPrice) & ","
                strSQL = strSQL & CStr(myGoodsRegist.HighPrice) & ",'"
                strSQL = strSQL & Replace(CStr(myGoodsRegist.Yobi), "'", "''") & "',"
                strSQL = strSQL & CStr(myGoodsRegist.Quantity) & ",'"
                strSQL = strSQL & Replace(CStr(myGoodsRegist.Media), "'", "''") & "')"

                ' Each record's INSERT is followed by a delete of TempSKU rows whose PCID matches
                ' getPassword(), so that delete runs once per record.
                WriteDB(strSQL)
                'SKUをTempSKUから削除する
                WriteDB("DELETE TempSKU.PCID FROM TempSKU WHERE (((TempSKU.PCID)='" & Replace(CStr(getPassword()), "'", "''") & "'))")
            Next
        End Sub
        '----------------------------------------------------------------------------
        ' FUNCTION  : １つ前のGoodsInfoのクラスオブジェクトを返す
        '----------------------------------------------------------------------------
        Public Function previousGoods() As GoodsInfo

            ' The cursor moves first and is clamped to 0 if it leaves the range, so stepping back
            ' from the first record, or from -1, returns the first record again. From intNow =
            ' Count, as left by add or Clear, it returns the last record. An empty list throws
            ' from the List indexer.
            intNow = intNow - 1
            If 0 <= intNow And intNow < GoodsInfoList.Count Then
                previousGoods = GoodsInfoList(intNow)
            Else
                intNow = 0
                previousGoods = GoodsInfoList(intNow)
            End If

        End Function
        '----------------------------------------------------------------------------
        ' FUNCTION  : １つ後のGoodsInfoのクラスオブジェクトを返す
        '----------------------------------------------------------------------------
        Public Function nextGoods() As GoodsInfo
            ' Past the end it returns Nothing but leaves the cursor at Count, so a following add
            ' appends a new record.
            intNow = intNow + 1
            If intNow < GoodsInfoList.Count Then
                nextGoods = GoodsInfoList(intNow)
            Else
                nextGoods = Nothing
            End If
        End Function
        '----------------------------------------------------------------------------
        ' FUNCTION  : コレクション内での最初のGoodsInfoクラスオブジェクトを返す
        '----------------------------------------------------------------------------
        Public Function firstGoods() As GoodsInfo
            ' On an empty list the indexer throws; LastGoods behaves the same way.
            intNow = 0
            firstGoods = GoodsInfoList(intNow)
        End Function
        '----------------------------------------------------------------------------
        ' FUNCTION  : コレクション内での最後のGoodsInfoクラスオブジェクトを返す
        '----------------------------------------------------------------------------
        Public Function LastGoods() As GoodsInfo
            intNow = GoodsInfoList.Count - 1
            LastGoods = GoodsInfoList(intNow)
        End Function
        '----------------------------------------------------------------------------
        ' FUNCTION  : 指定したレコードNoのGoodsInfoクラスオブジェクトを返す
        '----------------------------------------------------------------------------
        Public Function GetGoodsInfo(ByVal intRecNo As Integer) As GoodsInfo
            ' The index is not checked and the cursor is not moved, so an index outside
            ' 0..MaxRecNo throws from the List indexer.
            GetGoodsInfo = GoodsInfoList(intRecNo)
        End Function
        '----------------------------------------------------------------------------
        ' Clear      : Nextコマンドの時に値をクリアする
        ' FUNCTION  : カレント・レコード位置にレコードがあればクリア
        '----------------------------------------------------------------------------
        Public Function Clear() As GoodsInfo

            ' Acts only when the cursor is on a record: it deletes that SKU from TempSKU in the
            ' database, removes the record from the list, and moves the cursor to Count so that
            ' the next add appends. The return value is Nothing in every case.
            If 0 <= intNow And intNow < GoodsInfoList.Count Then
                Dim delGoodsInfo As GoodsInfo = GoodsInfoList(intNow)
                WriteDB("Delete SKU From TempSKU where SKU = '" & Replace(delGoodsInfo.GoodsRegist.SKU, "'", "''") & "'")
                GoodsInfoList.RemoveAt(intNow)
                Clear = Nothing
                intNow = GoodsInfoList.Count
            End If
        End Function
        '----------------------------------------------------------------------------
        ' FUNCTION  : 本クラス内のコレクションを初期化する
        '----------------------------------------------------------------------------
        Public Sub AllClear()
            ' Only the list is emptied and intNow keeps its value; with MaxRecNo now -1, the next
            ' add appends whatever the cursor holds.
            GoodsInfoList.Clear()
        End Sub
    End Class
End Namespace
