Imports Symeren
Imports Symeren.DataBase

' 情報設定 (frmKakusyuSetteiFBA.btnSave_Click) sets the dbEnvironment members and calls Save; the timers
' and order jobs read them back from the table's one row through Load (dbEnvironment.Update).
Public Class EnvironmentTests
    Implements IDisposable

    ' Made before the test method runs: Mono runs dbEnvironment's shared initializer (its first Load)
    ' when it compiles a method that uses the class, as the program does only after its start-up
    ' has pointed the connection at the database.
    Private ReadOnly db As New ShippedDatabase()

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    <Fact>
    Public Sub SaveWritesTheOneRowAndLoadReadsItBack()
        dbEnvironment.Update()
        Dim env As dbEnvironment = dbEnvironment.Environment
        Assert.Equal(30, env.MailCheckInterval)

        env.MailAccount = "shop@example.jp"
        env.SMTPServer = "127.0.0.1"
        env.MailCheckFlg01 = True
        env.MailCheckInterval = 45
        env.MailCheckFlg02 = True
        env.MailCheckTime02 = New Date(2024, 5, 6, 10, 30, 15)
        env.DeliveryOther1 = "お客様's お届け"
        env.DeliveryOther3 = "その他3"
        env.StoreJudge03 = 2.5
        env.isLimitRate = True
        env.LimitRate = 15
        env.Save()
        env.Save()

        ' Changed in memory only: Update reads the stored row again.
        env.MailAccount = "other@example.jp"
        env.MailCheckFlg01 = False
        env.MailCheckInterval = 99
        env.DeliveryOther1 = ""
        env.StoreJudge03 = 0
        env.isLimitRate = False
        dbEnvironment.Update()

        Assert.Equal(1, UtilSymeren.ReadDB("Select * From Environment", "Environment").Tables(0).Rows.Count)
        Assert.Equal("shop@example.jp", env.MailAccount)
        Assert.Equal("127.0.0.1", env.SMTPServer)
        Assert.True(env.MailCheckFlg01)
        Assert.Equal(45, env.MailCheckInterval)
        Assert.True(env.MailCheckFlg02)
        Assert.Equal("10:30", env.MailCheckTime02.ToString("HH:mm"))
        Assert.Equal(0, env.MailCheckTime02.Second)
        Assert.Equal("お客様's お届け", env.DeliveryOther1)
        Assert.Equal("その他3", env.DeliveryOther3)
        Assert.Equal(2.5, env.StoreJudge03)
        Assert.True(env.isLimitRate)
        Assert.Equal(15, env.LimitRate)
        Assert.False(env.MailCheckFlg03)
    End Sub

    <Fact>
    Public Sub SaveWhoseRowIsRefusedKeepsTheStoredRow()
        ' Jet refuses a text longer than its TEXT(255) column; SQLite takes any length, so a trigger
        ' stands in for the column's size.
        db.Seed("CREATE TRIGGER TextSize BEFORE INSERT ON Environment WHEN length(NEW.CPIgnoreSeller1) > 255 BEGIN SELECT RAISE(ABORT, 'field too small'); END")
        dbEnvironment.Update()
        Dim env As dbEnvironment = dbEnvironment.Environment
        env.MailCheckInterval = 45
        env.CPIgnoreSeller1 = New String("x"c, 256)
        Assert.Throws(Of ApplicationException)(Sub() env.Save())

        dbEnvironment.Update()
        Assert.Equal(30, env.MailCheckInterval)
    End Sub

End Class
