' Builds tab-separated marketplace flat files in SymerenFolder, encoded with code page 932, and
' hands each closed file to UtilAzure for upload. SpApiOAuthFlag chooses the SP-API path or the
' older path, and that path names the same feed type wrapped in underscores. Upload and
' ExhibitUpload write the inventory-loader layout, and ExhibitPriceChange writes the price-only
' layout. In each of them, the header row fixes the column set, and every data row must then write
' the same number of tab-separated fields in the same order. The mail helpers build a date header
' string, send through an SMTP helper, and fetch POP3 messages into string arrays using connection
' settings from Parameters and Environment.
Imports Symeren
Imports Symeren.CoreComponent.Mail
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Web.Script.Serialization
Imports Symeren.DataBase.dbEnvironment

Namespace Symeren
Partial Public Class UtilSymeren

    ''' <summary>
    ''' Writes a header row and then one row per item, then uploads the file. The header depends on
    ''' isFBA, on the first item's ShipGroup and on Parameters.DangerousFeed, so GoodsList must
    ''' contain at least one item. For merchant rows, isDell writes quantity 0 and "x" in
    ''' add-delete. Otherwise quantity is written only when isQuantityChange is set.
    ''' </summary>
    Public Shared Sub Upload(Frm As Form, GoodsList As List(Of Goods), strFileName As String, isDell As Boolean, isFBA As Boolean)

        Dim sw As System.IO.StreamWriter
        ' The minimum is always written as 1. The maximum is 1000000 unless an item's HighPrice is
        ' above that, in which case HighPrice is written.
        Dim strMinimumSellerAllowedPrice As String = "1"
        Dim strMaximumSellerAllowedPrice As String = "1000000"
        'roomNo2485
        Dim isDangerousFeed As Boolean = Symeren.Parameters.DangerousFeed
        ' Goes only into the 12th dangerous-goods column of FBA rows, which is
        ' supplier_declared_dg_hz_regulation1.
        Dim isSupplierDeclaredDGHZRegulation As String = Symeren.Parameters.SupplierDeclaredDGHZRegulation

        ' Append is False, so an existing file with this name is overwritten. Code page 932 is
        ' Shift_JIS.
        sw = New System.IO.StreamWriter(System.IO.Path.Combine(SymerenFolder, strFileName), False, System.Text.Encoding.GetEncoding(932))
        sw.Write("sku" & vbTab)
        sw.Write("product-id" & vbTab)
        sw.Write("product-id-type" & vbTab)
        sw.Write("optional-payment-type-exclusion" & vbTab)
        sw.Write("price" & vbTab)
        sw.Write("minimum-seller-allowed-price" & vbTab)
        sw.Write("maximum-seller-allowed-price" & vbTab)
        sw.Write("item-condition" & vbTab)
        sw.Write("quantity" & vbTab)
        sw.Write("add-delete" & vbTab)
        sw.Write("will-ship-internationally" & vbTab)
        If isFBA Then
            sw.Write("item-note" & vbTab)
            sw.Write("fulfillment-center-id" & vbTab)
        Else
            sw.Write("item-note" & vbTab)
            ' The shipping-group column is decided by the first item only. The rows check the same
            ' first item, so when it has a ShipGroup every row gets the column, even if that row's
            ' own value is empty.
            If GoodsList(0).ShipGroup <> "" Then
                sw.Write(vbTab)
                sw.Write("merchant-shipping-group-name")
            End If
        End If

        'roomNo2485
        If isDangerousFeed Then
            ' Appends 23 dangerous-goods columns, each led by a tab. When the preceding header
            ' field already ends in a tab, this leaves an unnamed empty column. The rows write the
            ' same tab pattern, so the fields still line up under their names.
            sw.Write(vbTab + "batteries_required")
            sw.Write(vbTab + "are_batteries_included")
            sw.Write(vbTab + "battery_cell_composition")
            sw.Write(vbTab + "battery_type")
            sw.Write(vbTab + "number_of_batteries")
            sw.Write(vbTab + "battery_weight")
            sw.Write(vbTab + "number_of_lithium_ion_cells")
            sw.Write(vbTab + "number_of_lithium_metal_cells")
            sw.Write(vbTab + "lithium_battery_packaging")
            sw.Write(vbTab + "lithium_battery_energy_content")
            sw.Write(vbTab + "lithium_battery_weight")
            sw.Write(vbTab + "supplier_declared_dg_hz_regulation1")
            sw.Write(vbTab + "hazmat_united_nations_regulatory_id")
            sw.Write(vbTab + "safety_data_sheet_url")
            sw.Write(vbTab + "item_weight")
            sw.Write(vbTab + "item_volume")
            sw.Write(vbTab + "flash_point")
            sw.Write(vbTab + "ghs_classification_class1")
            sw.Write(vbTab + "item_weight_unit_of_measure")
            sw.Write(vbTab + "item_volume_unit_of_measure")
            sw.Write(vbTab + "lithium_battery_energy_content_unit_of_measure")
            sw.Write(vbTab + "lithium_battery_weight_unit_of_measure")
            sw.Write(vbTab + "battery_weight_unit_of_measure")
        End If

        ' Ends the header row. Each data row below ends with the same vbCrLf.
        sw.Write(vbCrLf)

        For Each objGoods As Goods In GoodsList

            sw.Write(objGoods.SKU + vbTab)
            sw.Write(objGoods.ProductId + vbTab)
            sw.Write(objGoods.ProductIdType & vbTab)

            ' Builds the payment-exclusion cell from markers in Yobi. Both markers give "exclude
            ' cod, cvs", only isNotCvs:1 gives "exclude cvs", and neither gives "exclude_none".
            Dim rep As String = ""
            If objGoods.Yobi.Contains("isNotCod:1") Then
                rep = "cod"
            End If
            If objGoods.Yobi.Contains("isNotCvs:1") Then
                If rep = "" Then
                    rep = "cvs"
                Else
                    rep += ", cvs"
                End If
            End If
            If rep <> "" Then
                rep = "exclude " & rep
            Else
                rep = "exclude_none"
            End If
            sw.Write(rep + vbTab)

            sw.Write(objGoods.CurrentPrice & vbTab)
            sw.Write(strMinimumSellerAllowedPrice & vbTab)
            ' For example, a HighPrice of 500000 writes the default 1000000, while 1500000 writes
            ' 1500000 itself.
            If objGoods.HighPrice <= 1000000 Then
                sw.Write(strMaximumSellerAllowedPrice & vbTab)
            Else
                sw.Write(objGoods.HighPrice & vbTab)
            End If
            sw.Write(objGoods.Condition & vbTab)
            If Not isFBA Then
                If isDell Then
                    sw.Write("0" & vbTab)
                    sw.Write("x" & vbTab)
                Else
                    ' IIf returns Object and evaluates both branches. The quantity cell is left
                    ' blank when isQuantityChange is False, and the next tab leaves add-delete
                    ' blank.
                    sw.Write(IIf(objGoods.isQuantityChange, objGoods.Quantity, "") & vbTab)
                    sw.Write(vbTab)
                End If
                sw.Write(objGoods.OverSeaShip & vbTab)

                sw.Write(objGoods.Comment & vbTab)
                ' Repeats the header's first-item test, so this row has the column exactly when
                ' the header does.
                If GoodsList(0).ShipGroup <> "" Then
                    sw.Write(vbTab & objGoods.ShipGroup)
                End If
            End If
            ' FBA rows carry quantity, a blank add-delete, OverSeaShip and Comment, with the
            ' fulfillment center fixed to AMAZON_JP to match the FBA header.
            If isFBA Then
                sw.Write(IIf(objGoods.isQuantityChange, objGoods.Quantity, "") & vbTab)
                sw.Write(vbTab)
                sw.Write(objGoods.OverSeaShip & vbTab)

                sw.Write(objGoods.Comment & vbTab)
                sw.Write("AMAZON_JP" & vbTab)
            End If
            'roomNo2485
            If isDangerousFeed Then
                If isFBA Then
                    ' FBAバトリーOFFの場合、Amazon側が特定の値を入力必須。
                    sw.Write(vbTab + "false")
                    sw.Write(vbTab + "false")
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab + isSupplierDeclaredDGHZRegulation)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                Else
                    ' 自己配送バトリーOFFの場合、テンプレートは作成できるがアップロードできずCSVエラーに。
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                    sw.Write(vbTab)
                End If
            End If
            'end

            sw.Write(vbCrLf)

        Next

        ' Closing flushes the buffered text, so this must run before the upload reads the file
        ' from disk.
        sw.Close()

        'roomNo3027
        If SpApiOAuthFlag Then
            ' The upload reads the file from where it was written. The two APIs name the same feed type,
            ' and the older one wraps the name in underscores.
            UtilAzure.ExcuteFileUploadSpApi(System.IO.Path.Combine(SymerenFolder, strFileName), "POST_FLAT_FILE_INVLOADER_DATA")
        Else
            UtilAzure.ExcuteFileUploadWmsApi(System.IO.Path.Combine(SymerenFolder, strFileName), "_POST_FLAT_FILE_INVLOADER_DATA_")
        End If
        'end

    End Sub

    ''' <summary>
    ''' Opens the order details page for OrderNo in the default browser. OrderNo is appended to the
    ''' query string without encoding.
    ''' </summary>
    Public Shared Sub PayBack(OrderNo As String)
        '2ページ(注文詳細)に移動
        Process.Start("https://sellercentral.amazon.co.jp/gp/orders-v2/details?ie=UTF8&orderID=" & OrderNo)
    End Sub
    ''' <summary>
    ''' Writes a price-only template with three fixed lines followed by one sku, price, currency row
    ''' per item, then uploads it. An empty list still produces and uploads a file holding only the
    ''' three fixed lines.
    ''' </summary>
    Public Shared Sub ExhibitPriceChange(Frm As Form, colobjGoods As List(Of Goods), strFileName As String)

        Dim wText As System.IO.StreamWriter = New System.IO.StreamWriter(System.IO.Path.Combine(SymerenFolder, strFileName), False, System.Text.Encoding.GetEncoding(932))

        ' ファイル先頭行を設定
        wText.WriteLine("TemplateType=PriceInventory" & vbTab & "Version=2018.0924" & vbTab & "この行はAmazonが使用しますので変更や削除しないでください。" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab)

        ' The second line holds display labels and the third holds the machine column names. Both
        ' must stay in this order, after the template line and before the data.
        wText.WriteLine("商品管理番号" & vbTab & "販売価格" & vbTab & "通貨コード")
        wText.WriteLine("sku" & vbTab & "price" & vbTab & "currency")


        ' Each row has exactly three fields, and the currency is always JPY whatever the item
        ' holds.
        For Each ogoods In colobjGoods
            wText.Write(ogoods.SKU & vbTab)
            wText.Write(ogoods.CurrentPrice & vbTab)
            wText.Write("JPY")
            wText.WriteLine()
        Next

        ' The file is closed before upload so that the uploader sees all rows.
        wText.Close()

        'roomNo3027
        If SpApiOAuthFlag Then
            ' Same choice between the two upload paths as in Upload, but with the
            ' price-and-quantity feed type.
            UtilAzure.ExcuteFileUploadSpApi(System.IO.Path.Combine(SymerenFolder, strFileName), "POST_FLAT_FILE_PRICEANDQUANTITYONLY_UPDATE_DATA")
        Else
            UtilAzure.ExcuteFileUploadWmsApi(System.IO.Path.Combine(SymerenFolder, strFileName), "_POST_FLAT_FILE_PRICEANDQUANTITYONLY_UPDATE_DATA_")
        End If
        'end
    End Sub
    ''' <summary>
    ''' Like Upload, but merchant rows always carry the quantity, and FBA battery values can come
    ''' from each item.
    ''' </summary>
    Public Shared Sub ExhibitUpload(GoodsList As List(Of Goods), strFileName As String, isFBA As Boolean)

        ' The writer is opened on a path built by concatenating the folder and file name with a
        ' backslash.
        Dim sw As IO.StreamWriter
        Dim strMinimumSellerAllowedPrice As String = "1"
        Dim strMaximumSellerAllowedPrice As String = "1000000"
        ' Remembers whether the header got the shipping-group column, so that every row adds the
        ' column exactly when the header has it.
        Dim bolShipGroup As Boolean = False
        'roomNo2485
        Dim isDangerousFeed As Boolean = Symeren.Parameters.DangerousFeed
        Dim isSupplierDeclaredDGHZRegulation As String = Symeren.Parameters.SupplierDeclaredDGHZRegulation

        sw = New IO.StreamWriter(SymerenFolder & "\" & strFileName, False, System.Text.Encoding.GetEncoding(932))

        sw.Write("sku" & vbTab)
        sw.Write("product-id" & vbTab)
        sw.Write("product-id-type" & vbTab)
        sw.Write("optional-payment-type-exclusion" & vbTab)
        sw.Write("price" & vbTab)
        sw.Write("minimum-seller-allowed-price" & vbTab)
        sw.Write("maximum-seller-allowed-price" & vbTab)
        sw.Write("item-condition" & vbTab)
        sw.Write("quantity" & vbTab)
        sw.Write("add-delete" & vbTab)
        ' Unlike Upload, this header field has no trailing tab, and each following header field
        ' brings its own leading tab. So no unnamed column appears before the dangerous-goods
        ' block.
        sw.Write("will-ship-internationally")

        If isFBA Then
            sw.Write(vbTab & "item-note")
            sw.Write(vbTab & "fulfillment-center-id")
        Else
            sw.Write(vbTab & "item-note")
            ' The shipping-group column depends on Parameters.ShipGroup rather than on any item.
            ' This makes an empty GoodsList safe here, and it produces a header-only file.
            If Parameters.ShipGroup <> "" Then
                sw.Write(vbTab)
                sw.Write("merchant-shipping-group-name")
                bolShipGroup = True
            End If
        End If

        'roomNo2485
        If isDangerousFeed Then
            sw.Write(vbTab + "batteries_required")
            sw.Write(vbTab + "are_batteries_included")
            sw.Write(vbTab + "battery_cell_composition")
            sw.Write(vbTab + "battery_type")
            sw.Write(vbTab + "number_of_batteries")
            sw.Write(vbTab + "battery_weight")
            sw.Write(vbTab + "number_of_lithium_ion_cells")
            sw.Write(vbTab + "number_of_lithium_metal_cells")
            sw.Write(vbTab + "lithium_battery_packaging")
            sw.Write(vbTab + "lithium_battery_energy_content")
            sw.Write(vbTab + "lithium_battery_weight")
            sw.Write(vbTab + "supplier_declared_dg_hz_regulation1")
            sw.Write(vbTab + "hazmat_united_nations_regulatory_id")
            sw.Write(vbTab + "safety_data_sheet_url")
            sw.Write(vbTab + "item_weight")
            sw.Write(vbTab + "item_volume")
            sw.Write(vbTab + "flash_point")
            sw.Write(vbTab + "ghs_classification_class1")
            sw.Write(vbTab + "item_weight_unit_of_measure")
            sw.Write(vbTab + "item_volume_unit_of_measure")
            sw.Write(vbTab + "lithium_battery_energy_content_unit_of_measure")
            sw.Write(vbTab + "lithium_battery_weight_unit_of_measure")
            sw.Write(vbTab + "battery_weight_unit_of_measure")
        End If
        'end

        sw.Write(vbCrLf)

        For Each objGoods In GoodsList
            Dim rep As String = ""
            With objGoods

                sw.Write(.SKU & vbTab)
                sw.Write(.ProductId & vbTab)
                sw.Write(.ProductIdType & vbTab)

                If .Yobi.Contains("isNotCod:1") Then
                    rep = "cod"
                End If
                If .Yobi.Contains("isNotCvs:1") Then
                    If rep = "" Then
                        rep = "cvs"
                    Else
                        rep += ", cvs"
                    End If
                End If
                If rep <> "" Then
                    rep = "exclude " & rep
                Else
                    rep = "exclude_none"
                End If
                sw.Write(rep & vbTab)

                sw.Write(.CurrentPrice & vbTab)
                sw.Write(strMinimumSellerAllowedPrice & vbTab)
                If .HighPrice <= 1000000 Then
                    sw.Write(strMaximumSellerAllowedPrice & vbTab)
                Else
                    sw.Write(.HighPrice & vbTab)
                End If
                sw.Write(.Condition & vbTab)
                ' FBA rows leave quantity blank, while merchant rows always write Quantity.
                ' Add-delete is then always blank.
                If isFBA Then
                    sw.Write(vbTab)
                Else
                    sw.Write(.Quantity & vbTab)
                End If
                sw.Write(vbTab)
                ' OverSeaShip has no trailing tab, because the note and the fields after it each
                ' start with their own tab.
                sw.Write(.OverSeaShip)

                If isFBA Then
                    ' The CRLF pairs in the note are removed so that a multi-line note cannot
                    ' split the record. A Nothing note concatenates as empty text, which leaves
                    ' just the tab.
                    If .Comment IsNot Nothing Then
                        sw.Write(vbTab & objGoods.Comment.Replace(vbCrLf, ""))
                    Else
                        sw.Write(vbTab & objGoods.Comment)
                    End If
                    ' The FBA fulfillment center is fixed, as in Upload.
                    sw.Write(vbTab & "AMAZON_JP")
                Else
                    If .Comment IsNot Nothing Then
                        sw.Write(vbTab & objGoods.Comment.Replace(vbCrLf, ""))
                    Else
                        sw.Write(vbTab & .Comment)
                    End If
                    ' Uses the header decision rather than the item's value, so an item with an
                    ' empty ShipGroup still writes the tab.
                    If bolShipGroup Then
                        sw.Write(vbTab & objGoods.ShipGroup)
                    End If
                End If

                'roomNo2485
                If isDangerousFeed Then
                    If isFBA Then
                        ' FBAバトリーOFFの場合、Amazon側が特定の値を入力必須。
                        If objGoods.batteries_required OrElse objGoods.are_batteries_included Then
                            ' データベースにセットされているべき値。
                            If objGoods.batteries_required Then
                                sw.Write(vbTab + "true")
                            Else
                                sw.Write(vbTab + "false")
                            End If
                            If objGoods.are_batteries_included Then
                                sw.Write(vbTab + "true")
                            Else
                                sw.Write(vbTab + "false")
                            End If
                            sw.Write(vbTab + objGoods.battery_cell_composition)
                            sw.Write(vbTab + objGoods.battery_type)
                            sw.Write(vbTab + objGoods.number_of_batteries)
                            sw.Write(vbTab + objGoods.battery_weight)
                            sw.Write(vbTab + objGoods.number_of_lithium_ion_cells)
                            sw.Write(vbTab + objGoods.number_of_lithium_metal_cells)
                            sw.Write(vbTab + objGoods.lithium_battery_packaging)
                            sw.Write(vbTab + objGoods.lithium_battery_energy_content)
                            sw.Write(vbTab + objGoods.lithium_battery_weight)
                            ' In this branch the regulation value comes from the item, not from
                            ' Parameters.SupplierDeclaredDGHZRegulation.
                            sw.Write(vbTab + objGoods.supplier_declared_dg_hz_regulation)
                            sw.Write(vbTab + objGoods.hazmat_united_nations_regulatory_id)
                            sw.Write(vbTab + objGoods.safety_data_sheet_url)
                            sw.Write(vbTab + objGoods.item_weight)
                            sw.Write(vbTab + objGoods.item_volume)
                            sw.Write(vbTab + objGoods.flash_point)
                            sw.Write(vbTab + objGoods.ghs_classification_class)
                            sw.Write(vbTab + objGoods.item_weight_unit_of_measure)
                            sw.Write(vbTab + objGoods.item_volume_unit_of_measure)
                            sw.Write(vbTab + objGoods.lithium_battery_energy_content_unit_of_measure)
                            sw.Write(vbTab + objGoods.lithium_battery_weight_unit_of_measure)
                            sw.Write(vbTab + objGoods.battery_weight_unit_of_measure)
                        Else
                            ' The fallback matches Upload's FBA defaults: false, false, 9 blank
                            ' fields, the parameter value, and 11 blank fields.
                            sw.Write(vbTab + "false")
                            sw.Write(vbTab + "false")
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab + isSupplierDeclaredDGHZRegulation)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                            sw.Write(vbTab)
                        End If
                    Else
                        ' 自己配送バトリーOFFの場合、テンプレートは作成できるがアップロードできずCSVエラーに。
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                        sw.Write(vbTab)
                    End If
                End If
                'end

                sw.Write(vbCrLf)
            End With
        Next

        ' The file must be closed and flushed before UtilAzure reads it back from the same path.
        sw.Close()

        'roomNo3027
        If SpApiOAuthFlag Then
            UtilAzure.ExcuteFileUploadSpApi(SymerenFolder & "\" & strFileName, "POST_FLAT_FILE_INVLOADER_DATA")
        Else
            UtilAzure.ExcuteFileUploadWmsApi(SymerenFolder & "\" & strFileName, "_POST_FLAT_FILE_INVLOADER_DATA_")
        End If
        'end

    End Sub

    ''' <summary>
    ''' Returns a mail-style date string such as "Mon, 5 Mar YYYY hh:mm:ss +0900". The day is not
    ''' zero-padded, and the time comes from the current culture's long time pattern.
    ''' </summary>
    Public Shared Function getMailSendDate() As String

        Dim strD0 As String
        Dim strD1 As String

        ' The day and month names are chosen by Select Case rather than by culture formatting, so
        ' they stay in English on any locale.
        Select Case Now.DayOfWeek
            Case System.DayOfWeek.Monday
                strD0 = "Mon,"
            Case System.DayOfWeek.Tuesday
                strD0 = "Tue,"
            Case System.DayOfWeek.Wednesday
                strD0 = "Wed,"
            Case System.DayOfWeek.Thursday
                strD0 = "Thu,"
            Case System.DayOfWeek.Friday
                strD0 = "Fri,"
            Case System.DayOfWeek.Saturday
                strD0 = "Sat,"
            Case System.DayOfWeek.Sunday
                strD0 = "Sun,"
        End Select

        Select Case Now.Month
            Case 1
                strD1 = " Jan"
            Case 2
                strD1 = " Feb"
            Case 3
                strD1 = " Mar"
            Case 4
                strD1 = " Apr"
            Case 5
                strD1 = " May"
            Case 6
                strD1 = " Jun"
            Case 7
                strD1 = " Jul"
            Case 8
                strD1 = " Aug"
            Case 9
                strD1 = " Sep"
            Case 10
                strD1 = " Oct"
            Case 11
                strD1 = " Nov"
            Case 12
                strD1 = " Dec"
        End Select

        ' The +0900 offset is fixed text and does not depend on the machine's time zone.
        Return strD0 & " " & CStr(Now.Day) & strD1 & " " & CStr(Now.Year) & " " & Now.ToLongTimeString & " +0900"

    End Function
    ''' <summary>
    ''' Builds one message from the arguments and sends it. Using disposes the SMTP helper right
    ''' after the single send, including when Send throws.
    ''' </summary>
    Public Shared Sub SendMail(subject As String, body As String, toAddress As String)

        Using smtp = CreateSmtpMailSending()
            Dim model = CreateSendMailInfo(subject, body, toAddress)
            smtp.Send(model)
        End Using

    End Sub

    ''' <summary>
    ''' Resolves POP credentials and then creates and disposes a Pop3MailReceiving with them. No
    ''' messages are read here.
    ''' </summary>
    Private Shared Sub PopLogon()
        Dim PopServer As String = Environment.POPServer
        Dim PopPort As Integer = Parameters.PopPort
        Dim MailAccount As String
        Dim MailPassword As String
        Dim PopUseSsl As Boolean = Parameters.PopUseSsl

        ' When bolB is set, the account and password come from Environment. Otherwise they come
        ' from Parameters, with the stored password passed through DecryptString first.
        If Parameters.bolB Then
            ' 店毎のメールアドレスとパスワード
            MailAccount = Environment.MailAccount
            MailPassword = Environment.MailPassWd
        Else
            ' パラメータからメールアドレスとパスワード
            MailAccount = Parameters.strB
            MailPassword = DecryptString(Parameters.strC)
        End If


        ' Pop3接続保持、ログオン
        Using reciveMail = New Pop3MailReceiving(PopServer, PopPort, MailAccount, MailPassword, PopUseSsl)
        End Using
    End Sub

    ''' <summary>
    ''' Fetches messages newer than a stored date and message ID and returns one 7-element string
    ''' array per message. The elements are date, message ID, sender, subject, body, an empty slot,
    ''' and the first recipient.
    ''' </summary>
    Public Shared Function getMail(StPoint As Integer) As List(Of String())
        Try
            Dim listMail As New List(Of String())

            ' 受信メールをPopサーバから受信、指定の日時より後に受信したすべてのメールを取得する
            Dim reciveMailDate As DateTime = Parameters.QuatetiaReceivedDate

            Dim reciveMailID As String = Parameters.QuatetiaMessageID
            ' When no message ID is stored, or when StPoint is 1, the search restarts from three
            ' days ago with no ID. For example, StPoint 1 always gives a three-day window.
            If reciveMailID = "" OrElse StPoint = 1 Then
                reciveMailDate = Now.Subtract(New TimeSpan(3, 0, 0, 0))
                reciveMailID = ""
            End If

            Dim PopServer As String = Parameters.QuatetiaPopServer
            Dim MailAccount As String = Parameters.QuatetiaMailAddress
            Dim MailPassword As String = Parameters.QuatetiaMailPassword
            Dim PopPort As Integer = Parameters.QuatetiaPopPort
            Dim PopUseSsl As Boolean = Parameters.QuatetiaPopUseSsl

            Dim mails As List(Of Symeren.CoreComponent.Mail.ReciveMailModel)
            Using reciveMail = New Pop3MailReceiving(PopServer, PopPort, MailAccount, MailPassword, PopUseSsl)
                ' All messages are received inside the Using block, so the POP connection is
                ' disposed before any parsing starts.
                mails = reciveMail.ReceiveMails(reciveMailDate, reciveMailID)
            End Using

            ' 受信メール一覧
            For Each mail In mails

                ' Each message is handled in its own Try block, so a message that fails to convert
                ' is reported through ErrorHandler and skipped while the rest are still returned.
                Try
                    Dim xdate As String = String.Empty
                    ' A ReceiveDate of DateTime.MinValue means no date, and the first slot is left
                    ' empty.
                    If Not mail.ReceiveDate = DateTime.MinValue Then
                        xdate = mail.ReceiveDate.ToString()
                    End If

                    Dim xsubj As String = String.Empty
                    If Not String.IsNullOrWhiteSpace(mail.Subject) Then
                        ' A blank or Nothing subject stays an empty string. Otherwise the subject
                        ' is trimmed.
                        xsubj = mail.Subject?.Trim()
                    End If

                    Dim ckey As String = String.Empty
                    ' Only the first recipient is kept. It stays empty when ToAddress is Nothing
                    ' or has no entries.
                    If Not mail.ToAddress Is Nothing AndAlso mail.ToAddress.Count > 0 Then
                        ckey = mail.ToAddress(0)?.Trim()        ' Asins.key or LineOne.key
                    End If

                    ' 受信対象メールに必要な情報を追加
                    Dim objMessage As String() = {xdate, mail.MessageID?.Trim(), mail.FromAddress?.Trim(), xsubj, mail.Body?.Trim(), String.Empty, ckey}

                    ' The array order above is the contract for callers. Index 5 is always an
                    ' empty string, and the optional-chained fields become Nothing when their
                    ' source is Nothing.
                    listMail.Add(objMessage)

                    ' Logs each accepted message with its ID, date and subject, passing False as
                    ' ErrorLog's second argument.
                    ErrorLog(String.Concat("Info ID:", mail.MessageID, " Date:", mail.ReceiveDate, " Subject:", mail.Subject), False)
                Catch ex As Exception
                    ErrorHandler.ProcessError(ex, String.Empty, String.Concat("Err ID:", mail.MessageID, " Date:", mail.ReceiveDate, " Subject:", mail.Subject))
                End Try

            Next

            Return listMail

        Catch ex As Exception
            ' Rethrows unchanged and keeps the stack trace, so connection or receive failures
            ' reach the caller, unlike the per-message failures above.
            Throw
        End Try


    End Function
    ''' <summary>
    ''' Shows mes in a modal OK dialog with an error icon and the caption 確認.
    ''' </summary>
    Public Shared Sub MsgAndHelp(mes As String)
        MessageBox.Show(mes, "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Writes one Shift_JIS text file under SymerenFolder.
    ''' </summary>
    Public Shared Sub SaveTxtData(strMessage As String, strFolderName As String, strFileName As String)

        ' Any exception, including a failure to create the folder or open the file, is reported
        ' through the Message event with an "S:" prefix instead of being thrown.
        Try
            ' CreateDirectory also creates any missing parent folders in strFolderName.
            If Not System.IO.Directory.Exists(SymerenFolder & "\" & strFolderName) Then
                System.IO.Directory.CreateDirectory(SymerenFolder & "\" & strFolderName)
            End If
            ' Append is False, so an existing file of the same name is replaced.
            Dim sw As New System.IO.StreamWriter(SymerenFolder & "\" & strFolderName & "\" & strFileName, False, System.Text.Encoding.GetEncoding(932))
            sw.Write(strMessage)
            sw.Close()
        Catch ex As Exception
            RaiseEvent Message("S:[テキストデータ　ファイル保存]" & ex.Message)
        End Try

    End Sub


End Class
End Namespace
