Imports Symeren
Imports Symeren.DataBase

' An order (ReportOrder, read from OrderByReport) makes or updates its buyer's customer row (New
' Customer(order)); the order screens find the buyer by mail address or name and read or change it
' through dbCustomer.
Public Class CustomerTests

    Private Shared Sub SeedOrder(db As ShippedDatabase, orderId As String, customerName As String, receiverName As String, city As String)
        db.Seed("INSERT INTO OrderByReport (OrderID, Status, OrderReceptDate, EMail, CustomerName, ReceiverName, Address1, Address2, Address3," &
                " City, Pref, Post, Country, Comment, UPC, OrderGoodsList, CustomerID) VALUES (@p0, '', '2024-05-06 10:00:00', @p1, @p2, @p3," &
                " @p4, '', '', @p5, '東京都', '100-0001', 'JP', '', '', '', 0)",
                orderId, "buyer@example.jp", customerName, receiverName, "千代田1-1", city)
    End Sub

    ''' <summary>
    ''' The whole table is read through the program's own ReadDB. Single then fails the test unless
    ''' exactly one row has the order id.
    ''' </summary>
    Private Shared Function ReadOrder(orderId As String) As ReportOrder
        Dim ds As DataSet = UtilSymeren.ReadDB("Select * From OrderByReport", "OrderByReport")
        Return New ReportOrder(ds.Tables(0).Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("OrderID")) = orderId))
    End Function

    <Fact>
    Public Sub OrderMakesTheCustomerAndALaterOrderUpdatesIt()
        Using db As New ShippedDatabase()
            SeedOrder(db, "250-0000001-0000001", "山田 太郎", "山田 太郎", "千代田区")
            ' Building a Customer from the order is what creates the customer row. The checks
            ' below find that row by mail address, by name and by id.
            Dim first As New Customer(ReadOrder("250-0000001-0000001"))

            Dim id As Integer = dbCustomer.getCustomerId("buyer@example.jp")
            ' A found id is above 0; an address with no customer gives 0, as the last check of
            ' this test shows.
            Assert.True(id > 0)
            Assert.Equal(id, first.CustomerID)
            Assert.Equal(id, dbCustomer.getCustomerId2("山田 太郎"))
            Dim stored As Customer = dbCustomer.getCustomer(id)
            Assert.Equal("山田 太郎", stored.CustomerName)
            Assert.Equal("千代田区", stored.City)
            Assert.Equal("100-0001", stored.PostNo)

            ' Same buyer shipping to themselves again: the address is updated, no second row.
            SeedOrder(db, "250-0000001-0000002", "山田 太郎", "山田太郎", "中央区")
            ' The receiver 山田太郎 lacks the space in the buyer's name 山田 太郎. It still counts as the
            ' same person, so the city moves from 千代田区 to 中央区 on the same id.
            Dim second As New Customer(ReadOrder("250-0000001-0000002"))
            Assert.Equal(id, second.CustomerID)
            Assert.Equal("中央区", dbCustomer.getCustomer(id).City)

            ' A gift to someone else leaves the buyer's address alone.
            SeedOrder(db, "250-0000001-0000003", "山田 太郎", "佐藤 花子", "港区")
            Dim gift As New Customer(ReadOrder("250-0000001-0000003"))
            Assert.Equal(id, gift.CustomerID)
            Assert.Equal("中央区", dbCustomer.getCustomer(id).City)

            stored = dbCustomer.getCustomer(id)
            ' The apostrophe shows that UpdateCustomer stores a quote inside the text and reads it
            ' back unchanged.
            stored.Address2 = "O'Brien ビル 3F"
            dbCustomer.UpdateCustomer(stored)
            Assert.Equal("O'Brien ビル 3F", dbCustomer.getCustomer(id).Address2)
            Assert.Equal(0, dbCustomer.getCustomerId("nobody@example.jp"))
        End Using
    End Sub

    <Fact>
    Public Sub ABuyerWithAnApostropheShippingToThemselvesGetsTheAddressUpdated()
        Using db As New ShippedDatabase()
            ' Both names contain an apostrophe. The second order must still match the first row
            ' and update its city, not make a new customer.
            SeedOrder(db, "250-0000002-0000001", "O'Brien Tom", "O'Brien Tom", "千代田区")
            Dim first As New Customer(ReadOrder("250-0000002-0000001"))
            Assert.Equal("O'Brien Tom", dbCustomer.getCustomer(first.CustomerID).CustomerName)

            SeedOrder(db, "250-0000002-0000002", "O'Brien Tom", "O'Brien Tom", "中央区")
            Dim second As New Customer(ReadOrder("250-0000002-0000002"))
            Assert.Equal(first.CustomerID, second.CustomerID)
            Assert.Equal("中央区", dbCustomer.getCustomer(first.CustomerID).City)
        End Using
    End Sub

End Class
