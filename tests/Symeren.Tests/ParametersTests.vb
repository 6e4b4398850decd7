Imports Symeren

' The settings form sets Parameters members (each stored in table [Parameters] at once) and writes some
' keys itself (UpDateA → ReadWriteParameters); frmMain's start-up reads them all back with Parameters.Init.
<Collection("database")>
Public Class ParametersTests
    <Fact>
    Public Sub SettingsAreStoredAndReadBackByInit()
        Using db As New TestDatabase()
            Parameters.Init()
            Assert.Equal(257, Parameters.SouryouBook)
            Assert.True(Parameters.isSuspendedAdded)

            Parameters.SellerID = "OLD"
            Parameters.SellerID = "A1B2C3"
            Parameters.isSPAPI = True
            Parameters.intB = 587
            Parameters.UsedCartPercent = 2.5
            Parameters.LastReportID = 12345678901
            Parameters.QuatetiaReceivedDate = New Date(2024, 5, 6, 12, 34, 56)
            Parameters.SouryouOther = 400
            Parameters.ShipMethod = "ネコポス"
            ' The settings form's own write of column [A] for a key that has no row yet.
            UtilSymeren.ReadWriteParameters("Select * From [Parameters] Where [Key] = 'KaYen'",
                                            "Update [Parameters] Set [A] = '30' Where [Key] = 'KaYen'", "KaYen")

            ' Another PC changes a value in the shared database; Init reads the table again.
            UtilSymeren.WriteDB("UPDATE [Parameters] SET [A] = 'X9Y8' WHERE [Key] = 'SellerID'")
            UtilSymeren.SouryouOther = 0
            Parameters.Init()

            Assert.Equal("X9Y8", Parameters.SellerID)
            Assert.True(Parameters.isSPAPI)
            Assert.Equal(587, Parameters.intB)
            Assert.Equal(2.5, Parameters.UsedCartPercent)
            Assert.Equal(12345678901L, Parameters.LastReportID)
            Assert.Equal(New Date(2024, 5, 6, 12, 34, 56), Parameters.QuatetiaReceivedDate)
            Assert.Equal("ネコポス", Parameters.ShipMethod)
            Assert.Equal(30, Parameters.KaYen)
            Assert.Equal(400, UtilSymeren.SouryouOther)

            ' A second setting of a key updates its row instead of adding one.
            Dim rows As DataSet = UtilSymeren.ReadDB("Select * From [Parameters] Where [Key] = 'SellerID'", "Parameters")
            Assert.Equal(1, rows.Tables(0).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub StartUpgradesAnOlderDatabaseAndMovesItsReservedOrders()
        Using db As New TestDatabase()
            ' A database in use from before the 2021/3/29 version: goods, OrderByReport without its six
            ' flags, and a reserved order without a customer number.
            UtilSymeren.WriteDB("INSERT INTO goods ([sku]) VALUES ('G-1')")
            For Each column As String In {"isPrime", "isExpedited", "isCOD", "isSchedule", "needsTrackingNo", "isSuspended"}
                UtilSymeren.WriteDB("ALTER TABLE OrderByReport DROP COLUMN " & column)
            Next
            UtilSymeren.WriteDB("INSERT INTO ReserveAnOrder (OrderID, Status, OrderReceptDate) VALUES ('R-1', 'Unshipped', '2021/03/01')")
            Parameters.isSuspendedAdded = False

            ' frmMain's start-up step, on a window made without its constructor (which runs the licence check).
            Dim main As frmMain = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
            GC.SuppressFinalize(main)
            GetType(frmMain).GetMethod("VersionUp_20210329", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(main, Nothing)

            Assert.Equal(1, UtilSymeren.ReadDB("SELECT * FROM OrderByReport WHERE OrderID = 'R-1'", "OrderByReport").Tables(0).Rows.Count)
            Assert.True(Parameters.isSuspendedAdded)
        End Using
    End Sub
End Class
