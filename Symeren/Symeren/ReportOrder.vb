' Represents one order, with its goods lines, and moves it between order-report rows, the
' OrderByReport table and text for display. Report rows pass through setOrders, which groups them
' by OrderID. The first row of each order runs the OrderByReport constructor, and each later row
' adds only a goods line. Save writes the order, packing phone numbers, flags and service level
' into the tab-separated Comment column; the DataRow constructor unpacks that column again, so the
' two field orders must stay in step. Shared methods read or overwrite single columns by OrderID,
' and instance methods sum money values over the goods and lay out addresses and text.
Namespace Symeren
    ''' <summary>
    ''' Implements IMail through the three auto-properties at the end of the class; only Email is
    ''' filled by the constructors.
    ''' </summary>
    Public Class ReportOrder
        Implements IMail

        ''' <summary>
        ''' Status holds the order status; TostringAll compares it with "FBA" to pick the layout
        ''' without phone lines.
        ''' </summary>
        Public Status As String
        Public OrderID As String
        Public OrderReceptDate As Date
        Public CustomerName As String
        Public ReceiverName As String
        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public City As String
        Public Pref As String
        Public Post As String
        Public Country As String
        Public Comment As String
        Public UPC As String
        Public CustomerID As Integer
        ''' <summary>
        ''' Each element is one goods line. getTitle indexes element 0, so it expects at least one
        ''' line; both constructors can add lines, and AddOrder adds one each time.
        ''' </summary>
        Public OrderGoodsList As New List(Of OrderReportGoods)

        ''' <summary>
        ''' Loaded from the report row, or from the first two tab fields of Comment, and written
        ''' back only inside Comment by Save.
        ''' </summary>
        Public buyer_phone_number As String
        Public ship_phone_number As String

        ''' <summary>
        ''' These four flags are read only by the DataRow constructor and written only by the shared
        ''' update method. Save leaves them out of both its insert and its update.
        ''' </summary>
        Public isDeliverySheetPrint As Boolean
        Public isShippingLavelPrint As Boolean
        Public isOrderMailSend As Boolean
        Public isShippingMailSend As Boolean

        ''' <summary>
        ''' isSold, isCOD, isProm, isSchedule, isExpedited and isPrime go into Comment as fields 2
        ''' to 7, in that order, as the Boolean text "True" or "False".
        ''' </summary>
        Public isSold As Boolean
        Public isCOD As Boolean
        Public isProm As Boolean
        Public isSchedule As Boolean
        Public isExpedited As Boolean
        ''' <summary>
        ''' CODCollectibleAmount and AlreadyPaid are set only from a report row. Save does not store
        ''' them, so an order loaded from a DataRow leaves both at 0.
        ''' </summary>
        Public CODCollectibleAmount As Integer
        Public AlreadyPaid As Integer
        Public isPrime As Boolean
        Public ShipServiceLevel As String

        ''' <summary>
        ''' Both flags are stored in their own columns, and both the insert and the update in Save
        ''' write them.
        ''' </summary>
        Public needsTrackingNo As Boolean
        Public isSuspended As Boolean

        ''' <summary>
        ''' OrderMail, ShippingMail, ShippmentNo and ShippmentCompany are loaded from the DataRow
        ''' with DBNull turned into an empty string; the title fields are never filled by a
        ''' constructor.
        ''' </summary>
        Public OrderMail As String
        Public OrderMailTitle As String
        Public ShippingMail As String
        Public ShippingMailTitle As String
        Public ShippmentNo As String
        Public ShippmentCompany As String
        ''' <summary>
        ''' Adds up CODShippingPrice over all goods lines. An empty list gives 0, and Integer
        ''' addition throws OverflowException if the total passes Integer range.
        ''' </summary>
        Public Function getCODToll() As Integer
            Dim COD_Toll As Integer
            For Each ord In OrderGoodsList
                COD_Toll += ord.CODShippingPrice
            Next

            Return COD_Toll
        End Function
        ''' <summary>
        ''' Same loop as getCODToll, but over CODShippingTax.
        ''' </summary>
        Public Function getCODTollTax() As Integer
            Dim COD_Toll As Integer
            For Each ord In OrderGoodsList
                COD_Toll += ord.CODShippingTax
            Next

            Return COD_Toll
        End Function
        ''' <summary>
        ''' Sums the promotion amounts held in each goods line's PrmData. Each line's text is split
        ''' into entries, and the labels in each entry are turned into commas so the amounts can be
        ''' read as fields. Lines whose PrmData is Nothing add nothing.
        ''' </summary>
        Public Function getPromToll() As Integer
            Dim Prom_Toll As Integer = 0
            For Each ord In OrderGoodsList

                If Not ord.PrmData Is Nothing Then


                    ' Splits on the separator character in quotes; the empty entries it may leave
                    ' are skipped below.
                    Dim Proms = ord.PrmData.Split("区")

                    For Each Prom In Proms


                        ' Example: entry "Principal-100Shipping-50" turns into ",-100,-50". Split
                        ' gives "", "-100" and "-50", so the total changes by -150. An entry with
                        ' no label has no comma and is ignored.
                        If Not Prom = "" Then

                            Dim array As String
                            array = Prom.Replace("Principal", ",")

                            array = array.Replace("Shipping", ",")
                            If array.Contains(",") Then
                                ' Three or more parts add parts 1 and 2, and any further parts are
                                ' dropped. Exactly two parts, as in ",-100" from "Principal-100",
                                ' add part 1 only. CInt throws if a part is not numeric.
                                If 2 < array.Split(",").Length Then
                                    Prom_Toll += CInt(array.Split(",")(1)) + CInt(array.Split(",")(2))

                                ElseIf 2 = array.Split(",").Length Then
                                    Prom_Toll += CInt(array.Split(",")(1))

                                End If
                            End If
                        End If
                    Next
                End If
            Next

            Return Prom_Toll
        End Function
        ''' <summary>
        ''' Total of Sum over the goods lines; getTax does the same over TaxSum. Both return 0 for
        ''' an empty list.
        ''' </summary>
        Public Function getToll() As Integer
            Dim Goods_Toll As Integer
            For Each ord In OrderGoodsList
                Goods_Toll += ord.Sum
            Next

            Return Goods_Toll
        End Function

        Public Function getTax() As Integer
            Dim Goods_Tax As Integer
            For Each ord In OrderGoodsList
                Goods_Tax += ord.TaxSum
            Next

            Return Goods_Tax

        End Function

        ''' <summary>
        ''' Fills two output lines, resetting both to "" first. When IsZenkaku is false for all
        ''' three address fields, the parts are joined with spaces; otherwise they are run together
        ''' with no separator.
        ''' </summary>
        Public Sub getAddress12(ByRef strAddress1 As String, ByRef strAddress2 As String)
            strAddress1 = ""
            strAddress2 = ""
            ' And does not short-circuit, so IsZenkaku runs on all three fields. Example with Pref
            ' "A", City "B" and Address1 to Address3 "C", "D", "E": this branch gives "A B C" and
            ' "D E".
            If Not UtilSymeren.IsZenkaku(Address1) And Not UtilSymeren.IsZenkaku(Address2) And Not UtilSymeren.IsZenkaku(Address3) Then
                strAddress1 = Pref.Trim + " " + City.Trim + " " + Address1.Trim
                strAddress2 = Address2.Trim + " " + Address3.Trim
            Else
                If Address3.Trim.Length > 0 Then
                    strAddress1 = Pref.Trim + City.Trim + Address1.Trim + Address2.Trim
                    strAddress2 = Address3.Trim
                Else
                    strAddress1 = Pref.Trim + City.Trim + Address1.Trim
                    strAddress2 = Address2.Trim + Address3.Trim

                End If
            End If
        End Sub

        ''' <summary>
        ''' Same tests as getAddress12, but it can use a third output line. Only the branch where
        ''' IsZenkaku holds for some field and Address3 is not blank fills strAddress3; every other
        ''' branch leaves it "".
        ''' </summary>
        Public Sub getAddress123(ByRef strAddress1 As String, ByRef strAddress2 As String, ByRef strAddress3 As String)

            strAddress1 = ""
            strAddress2 = ""
            strAddress3 = ""
            If Not UtilSymeren.IsZenkaku(Address1) And Not UtilSymeren.IsZenkaku(Address2) And Not UtilSymeren.IsZenkaku(Address3) Then
                strAddress1 = Pref.Trim + " " + City.Trim + " " + Address1.Trim
                strAddress2 = Address2.Trim + " " + Address3.Trim
            Else
                If Address3.Trim.Length > 0 Then
                    strAddress1 = Pref.Trim + City.Trim + Address1.Trim
                    strAddress2 = Address2.Trim
                    strAddress3 = Address3.Trim
                Else
                    strAddress1 = Pref.Trim + City.Trim + Address1.Trim
                    strAddress2 = Address2.Trim + Address3.Trim
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a single-line address from the raw fields without trimming. A City of "--" is
        ''' left out, and the parts are joined by spaces; otherwise Pref, City and Address1 run
        ''' together.
        ''' </summary>
        Public Function getAddress() As String
            Dim strAddress As String
            If City = "--" Then
                strAddress = Pref + " " + Address1 + " " + Address2 + " " + Address3
            Else
                strAddress = Pref + City + Address1 + " " + Address2 + " " + Address3
            End If
            Return strAddress
        End Function

        ''' <summary>
        ''' Groups report rows into orders keyed by OrderID. Header fields come only from the first
        ''' row seen for each ID. Each later row with the same ID adds only its goods line, so a
        ''' differing address or status on that row is dropped.
        ''' </summary>
        Public Shared Function setOrders(OrderByReports As List(Of OrderByReport)) As Dictionary(Of String, ReportOrder)
            Dim ReportOrders As New Dictionary(Of String, ReportOrder)
            For Each OBR As OrderByReport In OrderByReports
                Dim RO As ReportOrder
                ' TryGetValue leaves RO as Nothing when the key is absent, and that is the test
                ' for a first occurrence.
                ReportOrders.TryGetValue(OBR.OrderID, RO)
                If RO Is Nothing Then
                    RO = New ReportOrder(OBR)
                    ReportOrders.Add(RO.OrderID, RO)
                Else
                    RO.AddOrder(OBR)
                End If
            Next

            Return ReportOrders
        End Function

        ''' <summary>
        ''' Copies the header fields from one report row and adds that row's goods line. CustomerID,
        ''' isSold and the print and mail flags keep their default values.
        ''' </summary>
        Public Sub New(OrderR As OrderByReport)
            Me.Status = OrderR.Status

            Me.OrderID = OrderR.OrderID
            Me.OrderReceptDate = OrderR.OrderReceptDate

            Me.Email = OrderR.EMail
            Me.CustomerName = OrderR.CustomerName
            Me.ReceiverName = OrderR.ReceiverName

            Me.Address1 = OrderR.Address1
            Me.Address2 = OrderR.Address2
            Me.Address3 = OrderR.Address3

            Me.City = OrderR.City
            Me.Pref = OrderR.Pref
            Me.Post = OrderR.Post
            Me.Country = OrderR.Country
            Me.Comment = OrderR.Comment
            Me.UPC = OrderR.UPC

            Me.buyer_phone_number = OrderR.buyer_phone_number
            Me.ship_phone_number = OrderR.ship_phone_number

            ' COD is inferred from a positive COD shipping price, and a promotion from a non-empty
            ' PrmData; otherwise both flags stay False.
            If 0 < OrderR.CODShippingPrice Then
                Me.isCOD = True
            Else
            End If
            If Not OrderR.PrmData Is Nothing Then
                If Not OrderR.PrmData = "" Then
                    Me.isProm = True
                Else

                End If
            End If
            Me.isSchedule = OrderR.isScheduled
            Me.isExpedited = OrderR.isExpedited

            Me.CODCollectibleAmount = OrderR.CODCollectibleAmount
            Me.AlreadyPaid = OrderR.AlreadyPaid
            Me.isPrime = OrderR.isPrime

            Me.ShipServiceLevel = OrderR.ShipServiceLevel

            ' Every order starts with exactly one goods line, taken from the same row.
            Me.OrderGoodsList.Add(New OrderReportGoods(OrderR))
        End Sub

        ''' <summary>
        ''' Rebuilds an order from an OrderByReport table row in the layout that Save writes. Status
        ''' and the four mail and shipment columns allow DBNull; the other columns are converted
        ''' directly.
        ''' </summary>
        Public Sub New(Row As DataRow)


            Me.OrderID = Row("OrderID")
            Me.Status = IIf(IsDBNull(Row("Status")), "", Row("Status"))
            Me.OrderReceptDate = Row("OrderReceptDate")

            Me.CustomerName = Row("CustomerName")
            Me.ReceiverName = Row("ReceiverName")
            Me.Email = Row("EMail")

            ' Each "?" in an address field is replaced by a full-width dash.
            Address1 = IIf(Row("Address1") = "", "", Replace(Row("Address1"), "?", "－", 1, -1, CompareMethod.Text))
            Address2 = IIf(Row("Address2") = "", "", Replace(Row("Address2"), "?", "－", 1, -1, CompareMethod.Text))
            Address3 = IIf(Row("Address3") = "", "", Replace(Row("Address3"), "?", "－", 1, -1, CompareMethod.Text))

            Me.City = Row("City")
            Me.Pref = Row("Pref")
            Me.Post = Row("Post")
            Me.Country = Row("Country")
            Me.Comment = Row("Comment")
            ' Unpacks Comment as Save packs it: phone numbers in fields 0 and 1, flags in fields 2
            ' to 7, service level in field 8. With only one field nothing is set, so the phones
            ' and ShipServiceLevel stay Nothing.
            If Me.Comment.Split(vbTab).Length > 1 Then
                Me.buyer_phone_number = Me.Comment.Split(vbTab)(0)
                Me.ship_phone_number = Me.Comment.Split(vbTab)(1)
                If Me.Comment.Split(vbTab).Length > 2 Then
                    ' A flag is True only for the exact text "True", which is what Save produces
                    ' when it joins a Boolean with &. Fields that are absent leave the flag at its
                    ' default of False.
                    If Me.Comment.Split(vbTab)(2) = "True" Then
                        Me.isSold = True
                    Else
                        Me.isSold = False
                    End If
                End If
                If Me.Comment.Split(vbTab).Length > 3 Then
                    If Me.Comment.Split(vbTab)(3) = "True" Then
                        Me.isCOD = True
                    Else
                        Me.isCOD = False
                    End If
                End If
                If Me.Comment.Split(vbTab).Length > 4 Then
                    If Me.Comment.Split(vbTab)(4) = "True" Then
                        Me.isProm = True
                    Else
                        Me.isProm = False
                    End If
                End If
                If Me.Comment.Split(vbTab).Length > 5 Then
                    If Me.Comment.Split(vbTab)(5) = "True" Then
                        Me.isSchedule = True
                    Else
                        Me.isSchedule = False
                    End If
                End If
                If Me.Comment.Split(vbTab).Length > 6 Then
                    If Me.Comment.Split(vbTab)(6) = "True" Then
                        Me.isExpedited = True
                    Else
                        Me.isExpedited = False
                    End If
                End If
                If Me.Comment.Split(vbTab).Length > 7 Then
                    If Me.Comment.Split(vbTab)(7) = "True" Then
                        Me.isPrime = True
                    Else
                        Me.isPrime = False
                    End If
                End If
                ' Save ends Comment with a tab, so a full record splits into 10 parts and field 8
                ' is present. A shorter record gives "".
                If Me.Comment.Split(vbTab).Length > 8 Then
                    Me.ShipServiceLevel = Me.Comment.Split(vbTab)(8)
                Else
                    Me.ShipServiceLevel = ""
                End If
            End If
            Me.UPC = Row("UPC")
            Me.CustomerID = Row("CustomerID")
            Me.isDeliverySheetPrint = Row("isDeliverySheetPrint")
            Me.isShippingLavelPrint = Row("isShippingLavelPrint")
            Me.isOrderMailSend = Row("isOrderMailSend")
            Me.isShippingMailSend = Row("isShippingMailSend")

            ' OrderMail, ShippingMail, ShippmentNo and ShippmentCompany become "" when the column
            ' is DBNull.
            Me.OrderMail = IIf(IsDBNull(Row("OrderMail")), "", Row("OrderMail"))


            Me.ShippingMail = IIf(IsDBNull(Row("ShippingMail")), "", Row("ShippingMail"))

            Me.ShippmentNo = IIf(IsDBNull(Row("ShippmentNo")), "", Row("ShippmentNo"))
            Me.ShippmentCompany = IIf(IsDBNull(Row("ShippmentCompany")), "", Row("ShippmentCompany"))

            Me.needsTrackingNo = Row("needsTrackingNo")
            Me.isSuspended = Row("isSuspended")
            ' The column holds the text from ToCSVOrderGoodsList: one goods record per line break,
            ' with tab-separated fields.
            Dim strRows As String() = CStr(Row("OrderGoodsList")).Split(vbCrLf)

            For Each Ogood As String In strRows
                ' Only lines with at least 10 tab-separated fields become goods. This drops the
                ' empty piece after the final line break and any short line.
                If Ogood.Split(vbTab).Length > 9 Then
                    Me.OrderGoodsList.Add(New OrderReportGoods(Ogood))
                End If
            Next

        End Sub

        ''' <summary>
        ''' Adds a goods line from another report row of the same order. Header fields are not
        ''' touched.
        ''' </summary>
        Public Sub AddOrder(ODR As OrderByReport)
            Me.OrderGoodsList.Add(New OrderReportGoods(ODR))
        End Sub

        ''' <summary>
        ''' Inserts the order as a new OrderByReport row and falls back to an update, as described
        ''' below.
        ''' </summary>
        Public Function Save() As Boolean
            ' Single quotes are doubled in local copies, not in the fields themselves, and these
            ' five copies go into the SQL without SqlText.
            Dim customerNameSql As String = Replace(CustomerName, "'", "''", 1, -1, CompareMethod.Text)
            Dim address1Sql As String = Replace(Address1, "'", "''", 1, -1, CompareMethod.Text)
            Dim address2Sql As String = Replace(Address2, "'", "''", 1, -1, CompareMethod.Text)
            Dim address3Sql As String = Replace(Address3, "'", "''", 1, -1, CompareMethod.Text)
            ' Comment is rebuilt from the current fields before each write and overwrites any
            ' earlier text. The order of the fields here must match the parsing in the DataRow
            ' constructor.
            Me.Comment = buyer_phone_number & vbTab & ship_phone_number & vbTab & isSold & vbTab & isCOD & vbTab & isProm & vbTab & isSchedule & vbTab & isExpedited & vbTab & isPrime & vbTab & ShipServiceLevel & vbTab

            Dim receiverNameSql As String = Replace(Me.ReceiverName, "'", "''", 1, -1, CompareMethod.Text)
            ' The date and the two Booleans are written as CStr text. OrderGoodsList goes in as
            ' ToCSVOrderGoodsList returns it, because that method has already doubled its quotes.
            Dim command As String = "Insert into OrderByReport (OrderID,Status,OrderReceptDate,EMail,CustomerName,ReceiverName,Address1,Address2,Address3,City,Pref,Post,Country,Comment,UPC,CustomerID,OrderGoodsList,needsTrackingNo,isSuspended) " +
                        "values ('" + SqlText(Me.OrderID) + "','" + SqlText(Me.Status) + "','" + CStr(Me.OrderReceptDate) + "','" + SqlText(Me.Email) + "','" + customerNameSql +
                        "','" + receiverNameSql + "','" + address1Sql + "','" + address2Sql + "','" + address3Sql + "','" + SqlText(Me.City) + "','" + SqlText(Me.Pref) + "','" +
                        SqlText(Me.Post) + "','" + SqlText(Me.Country) + "','" + SqlText(Me.Comment) + "','" + SqlText(Me.UPC) + "'," + CStr(Me.CustomerID) + ",'" + Me.ToCSVOrderGoodsList + "'," + CStr(needsTrackingNo) + "," + CStr(isSuspended) + ")"
            Try
                UtilSymeren.WriteDB(command)
                Return True
            Catch ex As Exception

                ' If the insert fails with an error whose text matches this pattern, the order is
                ' taken to exist already and is updated instead. The update writes neither
                ' OrderGoodsList nor CustomerID, nor the print and mail flags. Save returns False
                ' in this case, so True means only that the row was newly inserted. Any other
                ' error is thrown on to the caller.
                If ex.ToString Like "*重複登録*" Then
                    ' Reuses the quote-doubled copies made before the insert, so both statements
                    ' carry the same values.
                    Dim command2 As String = "UPDATE OrderByReport SET Status='" + SqlText(Me.Status) + "', OrderReceptDate='" + CStr(Me.OrderReceptDate) + "', EMail='" + SqlText(Me.Email) + "', CustomerName='" + customerNameSql +
                        "', ReceiverName='" + receiverNameSql + "', Address1='" + address1Sql + "', Address2='" + address2Sql + "', Address3='" + address3Sql + "', City='" + SqlText(Me.City) + "', Pref='" + SqlText(Me.Pref) + "', Post='" +
                        SqlText(Me.Post) + "', Country='" + SqlText(Me.Country) + "', Comment='" + SqlText(Me.Comment) + "', UPC='" + SqlText(Me.UPC) + "', needsTrackingNo=" + CStr(needsTrackingNo) + ", isSuspended=" + CStr(isSuspended) + " WHERE(OrderID='" + SqlText(Me.OrderID) + "')"
                    UtilSymeren.WriteDB(command2)
                Else
                    Throw
                End If
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Doubles every single quote so the value fits inside a quoted SQL literal; for example,
        ''' O'Neil becomes O''Neil.
        ''' </summary>
        Private Shared Function SqlText(value As String) As String
            Return Replace(value, "'", "''", 1, -1, CompareMethod.Text)
        End Function

        ''' <summary>
        ''' Serialises the goods lines for the OrderGoodsList column: each line's ToCSV followed by
        ''' a CRLF. The DataRow constructor splits this text back into goods.
        ''' </summary>
        Public Function ToCSVOrderGoodsList() As String
            Dim CSVText As String
            For Each OGoods In Me.OrderGoodsList
                CSVText += OGoods.ToCSV + vbCrLf
            Next
            ' Quotes are doubled here, so the result can go straight into a SQL literal and must
            ' not be passed through SqlText again.
            CSVText = Replace(CSVText, "'", "''", 1, -1, CompareMethod.Text)
            Return CSVText
        End Function

        ''' <summary>
        ''' Reads one column for an order. If ReadDB returns Nothing the result is "". Otherwise the
        ''' first row is read, so at least one matching row is expected.
        ''' </summary>
        Public Shared Function getShippmentNo(OrderID As String) As String
            Dim Command As String
            Command = "SELECT OrderByReport.ShippmentNo" +
                      " FROM(OrderByReport)" +
                      " WHERE (((OrderByReport.OrderID)='" + SqlText(OrderID) + "'))"
            Dim ds As DataSet
            Dim ShippmentNo As String = ""
            ds = UtilSymeren.ReadDB(Command, "OrderByReport")
            If ds IsNot Nothing Then
                ' DBNull in the column comes back as "".
                ShippmentNo = IIf(IsDBNull(ds.Tables(0).Rows(0)("ShippmentNo")), "", ds.Tables(0).Rows(0)("ShippmentNo"))
            Else

            End If

            Return ShippmentNo
        End Function

        ''' <summary>
        ''' Same pattern as getShippmentNo, for the ShippingMail column.
        ''' </summary>
        Public Shared Function getShippingMail(OrderID As String) As String
            Dim Command As String
            Command = "SELECT OrderByReport.ShippingMail" +
                      " FROM(OrderByReport)" +
                      " WHERE (((OrderByReport.OrderID)='" + SqlText(OrderID) + "'))"
            Dim ds As DataSet
            Dim ShippingMail As String = ""
            ds = UtilSymeren.ReadDB(Command, "OrderByReport")
            If ds IsNot Nothing Then
                ShippingMail = IIf(IsDBNull(ds.Tables(0).Rows(0)("ShippingMail")), "", ds.Tables(0).Rows(0)("ShippingMail"))
            Else

            End If

            Return ShippingMail
        End Function


        ''' <summary>
        ''' Reads all three shipment columns in one query. When ReadDB returns Nothing the ByRef
        ''' arguments keep whatever the caller passed in.
        ''' </summary>
        Public Shared Sub setShippingMailData(OrderID As String, ByRef ShippingMail As String, ByRef ShippmentNo As String, ByRef ShippmentCompany As String)
            Dim Command As String
            Command = "SELECT OrderByReport.ShippingMail, OrderByReport.ShippmentNo, OrderByReport.ShippmentCompany" +
                      " FROM(OrderByReport)" +
                      " WHERE (((OrderByReport.OrderID)='" + SqlText(OrderID) + "'))"
            Dim ds As DataSet
            ds = UtilSymeren.ReadDB(Command, "OrderByReport")
            If ds IsNot Nothing Then
                ShippingMail = IIf(IsDBNull(ds.Tables(0).Rows(0)("ShippingMail")), "", ds.Tables(0).Rows(0)("ShippingMail"))
                ShippmentNo = IIf(IsDBNull(ds.Tables(0).Rows(0)("ShippmentNo")), "", ds.Tables(0).Rows(0)("ShippmentNo"))
                ShippmentCompany = IIf(IsDBNull(ds.Tables(0).Rows(0)("ShippmentCompany")), "", ds.Tables(0).Rows(0)("ShippmentCompany"))
            Else

            End If
        End Sub

        ''' <summary>
        ''' Same pattern as getShippmentNo, for ShippingMailTitle.
        ''' </summary>
        Public Shared Function getShippingMailTitle(OrderID As String) As String
            Dim Command As String
            Command = "SELECT OrderByReport.ShippingMailTitle" +
                      " FROM(OrderByReport)" +
                      " WHERE (((OrderByReport.OrderID)='" + SqlText(OrderID) + "'))"
            Dim ds As DataSet
            Dim ShippingMailTitle As String = ""
            ds = UtilSymeren.ReadDB(Command, "OrderByReport")
            If ds IsNot Nothing Then
                ShippingMailTitle = IIf(IsDBNull(ds.Tables(0).Rows(0)("ShippingMailTitle")), "", ds.Tables(0).Rows(0)("ShippingMailTitle"))
            Else

            End If

            Return ShippingMailTitle
        End Function


        ''' <summary>
        ''' With one goods line this returns its name. Otherwise it returns the first line's name
        ''' plus a suffix holding the count of the other lines; three lines give the count 2.
        ''' </summary>
        Public Function getTitle() As String
            If Me.OrderGoodsList.Count = 1 Then
                Return Me.OrderGoodsList(0).GoodsName
            Else
                Return Me.OrderGoodsList(0).GoodsName + "　他" + CStr((Me.OrderGoodsList.Count - 1)) + "点"
            End If
        End Function


        ''' <summary>
        ''' Overwrites the stored mail body and title for an order. The body is quote-doubled here
        ''' in the same way SqlText would do it.
        ''' </summary>
        Public Shared Sub setShippingMail(OrderID As String, ShippingMailBody As String, ShippingMailTitle As String)
            ShippingMailBody = Replace(ShippingMailBody, "'", "''", 1, -1, CompareMethod.Text)
            UtilSymeren.WriteDB("UPDATE OrderByReport SET OrderByReport.ShippingMail = '" + ShippingMailBody + "', OrderByReport.ShippingMailTitle = '" + SqlText(ShippingMailTitle) + "'" +
                      " WHERE (((OrderByReport.OrderID)='" + SqlText(OrderID) + "'))")
        End Sub

        ''' <summary>
        ''' Stores the tracking number and carrier by OrderID without loading the order;
        ''' updateForShippmentNotification does the same from an instance.
        ''' </summary>
        Public Shared Sub setShippmentNoAndShippmentComany(orderID As String, ShippmentNo As String, ShippmentCompany As String)
            UtilSymeren.WriteDB("UPDATE OrderByReport SET OrderByReport.ShippmentNo = '" + SqlText(ShippmentNo) + "', OrderByReport.ShippmentCompany = '" + SqlText(ShippmentCompany) + "'" +
                " WHERE (((OrderByReport.OrderID)='" + SqlText(orderID) + "'))")
        End Sub

        Public Shared Sub Delite(OrderID As String)
            UtilSymeren.WriteDB("DELETE OrderByReport.OrderNo FROM(OrderByReport) WHERE (((OrderByReport.OrderID)='" + SqlText(OrderID) + "'))")
        End Sub

        ''' <summary>
        ''' Overwrites the four print and mail flags and the shipping mail body and title in one
        ''' statement. Every value must be passed in, because the statement does not keep the stored
        ''' ones.
        ''' </summary>
        Public Shared Sub update(OrderID As String, isDeliverySheetPrint As Boolean, isShippingLavelPrint As Boolean, isOrderMailSend As Boolean, isShippingMailSend As Boolean, ShippingMailBody As String, ShippingMailTitle As String)

            ShippingMailBody = Replace(ShippingMailBody, "'", "''", 1, -1, CompareMethod.Text)
            UtilSymeren.WriteDB("UPDATE OrderByReport SET OrderByReport.isDeliverySheetPrint = " + CStr(isDeliverySheetPrint) + ", OrderByReport.isShippingLavelPrint = " + CStr(isShippingLavelPrint) + ", OrderByReport.isOrderMailSend = " + CStr(isOrderMailSend) + ", OrderByReport.isShippingMailSend = " + CStr(isShippingMailSend) + ", OrderByReport.ShippingMail = '" + ShippingMailBody + "', OrderByReport.ShippingMailTitle = '" + SqlText(ShippingMailTitle) + "' WHERE (((OrderByReport.OrderID)='" + SqlText(OrderID) + "'))")
        End Sub


        ''' <summary>
        ''' One-line list entry. Marker characters come first: P for Prime, &gt; for expedited, +
        ''' for COD, and * for scheduled or a space if not. Then come the date, the time as HH:mm,
        ''' both names passed through UtilSymeren.Format with 6, and the title. Example: a scheduled
        ''' Prime order starts "P*".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return IIf(isPrime, "P", "") +
                IIf(isExpedited, ">", "") +
                IIf(isCOD, "+", "") +
                IIf(isSchedule, "*", " ") +
                Me.OrderReceptDate.ToShortDateString + " " + Strings.Format(Me.OrderReceptDate, "HH:mm") + " " +
                UtilSymeren.Format(Me.CustomerName, 6) + vbTab + UtilSymeren.Format((Me.ReceiverName), 6) + vbTab + Me.getTitle()
        End Function

        ''' <summary>
        ''' Builds the multi-line detail text. Each goods line's ToString is wrapped in line breaks
        ''' and placed between the buyer block and the delivery block.
        ''' </summary>
        Public Function TostringAll() As String
            Dim Gds As OrderReportGoods
            Dim Str As String


            For Each Gds In Me.OrderGoodsList
                Str += vbCrLf + Gds.ToString + vbCrLf
            Next

            ' Orders with status "FBA" get the base layout with no phone lines, whatever
            ' Parameters.isSPAPI holds.
            If Me.Status = "FBA" Then
                Return "注文ＩＤ　　　　　　　" + Me.OrderID + vbCrLf +
                    "注文受付日　　　　　　" + CStr(Me.OrderReceptDate) + vbCrLf +
                    "購入者のＥメール　　　" + Me.Email + vbCrLf +
                    "購入者の名前　　　　　" + Me.CustomerName + vbCrLf +
                    Str + vbCrLf +
                    "受取人　　　　　　　　" + Me.ReceiverName + vbCrLf +
                    "お届け先１　　　　　　" + Me.Address1 + vbCrLf +
                    "お届け先２　　　　　　" + Me.Address2 + vbCrLf +
                    "お届け先３　　　　　　" + Me.Address3 + vbCrLf +
                    "市町村　　　　　　　　" + Me.City + vbCrLf +
                    "都道府県　　　　　　　" + Me.Pref + vbCrLf +
                    "郵便番号　　　　　　　" + Me.Post + vbCrLf +
                    "国　　　　　　　　　　" + Me.Country
            Else
                ' This local shadows the ShipServiceLevel field, so the field is read here as
                ' Me.ShipServiceLevel.
                Dim ShipServiceLevel As String
                ShipServiceLevel = ""


                ' Only in this mode does the text get phone lines and an optional delivery-notice
                ' header built from isPrime and the service level.
                If Parameters.isSPAPI Then
                    If Me.isPrime Then
                        ShipServiceLevel = "配送注意　　　　　　　プライム対象商品"
                        If Me.ShipServiceLevel = "NextDay" Then
                            ShipServiceLevel += "・お急ぎ便(本州・四国・九州)" + vbCrLf
                        ElseIf Me.ShipServiceLevel = "SecondDay" Then
                            ShipServiceLevel += "・お急ぎ便(北海道・離島)" + vbCrLf
                        ElseIf Me.ShipServiceLevel = "SameDay" Then
                            ShipServiceLevel += "・当日お急ぎ便" + vbCrLf
                        ElseIf Me.ShipServiceLevel = "Standard" Then
                            ShipServiceLevel += "・通常配送" + vbCrLf
                        Else
                            ' For a Prime order with an unlisted level, the header still ends with
                            ' a line break.
                            ShipServiceLevel += vbCrLf
                        End If
                    Else
                        ' For non-Prime orders, NextDay and SecondDay give the same header.
                        ' Standard and any other level give no header, so the text starts at the
                        ' order ID.
                        If Me.ShipServiceLevel = "NextDay" Then
                            ShipServiceLevel = "配送注意　　　　　　　マケプレお急ぎ便" + vbCrLf
                        ElseIf Me.ShipServiceLevel = "SecondDay" Then
                            ShipServiceLevel = "配送注意　　　　　　　マケプレお急ぎ便" + vbCrLf
                        ElseIf Me.ShipServiceLevel = "SameDay" Then
                            ShipServiceLevel = "配送注意　　　　　　　当日お急ぎ便" + vbCrLf
                        End If
                    End If

                    Return ShipServiceLevel +
                    "注文ＩＤ　　　　　　　" + Me.OrderID + vbCrLf +
                    "注文受付日　　　　　　" + CStr(Me.OrderReceptDate) + vbCrLf +
                    "購入者のＥメール　　　" + Me.Email + vbCrLf +
                    "購入者の名前　　　　　" + Me.CustomerName + vbCrLf +
                    "購入者電話番号　　　　" + Me.buyer_phone_number + vbCrLf +
                    Str + vbCrLf +
                    "受取人　　　　　　　　" + Me.ReceiverName + vbCrLf +
                    "お届け先１　　　　　　" + Me.Address1 + vbCrLf +
                    "お届け先２　　　　　　" + Me.Address2 + vbCrLf +
                    "お届け先３　　　　　　" + Me.Address3 + vbCrLf +
                    "お届け先電話番号　　　" + Me.ship_phone_number + vbCrLf +
                    "市町村　　　　　　　　" + Me.City + vbCrLf +
                    "都道府県　　　　　　　" + Me.Pref + vbCrLf +
                    "郵便番号　　　　　　　" + Me.Post + vbCrLf +
                    "国　　　　　　　　　　" + Me.Country
                Else
                    Return "注文ＩＤ　　　　　　　" + Me.OrderID + vbCrLf +
                    "注文受付日　　　　　　" + CStr(Me.OrderReceptDate) + vbCrLf +
                    "購入者のＥメール　　　" + Me.Email + vbCrLf +
                    "購入者の名前　　　　　" + Me.CustomerName + vbCrLf +
                    Str + vbCrLf +
                    "受取人　　　　　　　　" + Me.ReceiverName + vbCrLf +
                    "お届け先１　　　　　　" + Me.Address1 + vbCrLf +
                    "お届け先２　　　　　　" + Me.Address2 + vbCrLf +
                    "お届け先３　　　　　　" + Me.Address3 + vbCrLf +
                    "市町村　　　　　　　　" + Me.City + vbCrLf +
                    "都道府県　　　　　　　" + Me.Pref + vbCrLf +
                    "郵便番号　　　　　　　" + Me.Post + vbCrLf +
                    "国　　　　　　　　　　" + Me.Country
                End If
            End If

        End Function


        ''' <summary>
        ''' Sets the tracking fields on this instance and writes them to its row, so the object and
        ''' the table hold the same values.
        ''' </summary>
        Public Sub updateForShippmentNotification(trackingNo As String, shippingMethod As String)
            Me.ShippmentNo = trackingNo
            Me.ShippmentCompany = shippingMethod
            UtilSymeren.WriteDB("UPDATE OrderByReport SET   OrderByReport.ShippmentNo = '" + SqlText(Me.ShippmentNo) + "', OrderByReport.ShippmentCompany = '" + SqlText(Me.ShippmentCompany) + "'" +
                "  WHERE OrderByReport.OrderID='" + SqlText(Me.OrderID) + "'")
        End Sub

        ''' <summary>
        ''' Subject and MailBody are not set anywhere in this class.
        ''' </summary>
        Public Property Subject As String Implements IMail.Subject
        Public Property MailBody As String Implements IMail.MailBody
        Public Property Email As String Implements IMail.Email

    End Class
End Namespace
