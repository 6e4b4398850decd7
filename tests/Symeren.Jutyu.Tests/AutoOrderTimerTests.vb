Imports System.Reflection
Imports Symeren

''' <summary>
''' The automatic order job: one tick of frmMain's 60-second Timer (Timer_Elapsed), raised on a
''' thread-pool thread as System.Timers raises it, with the order check (MailCheckFlg01) on and its
''' schedule (exemanage ExecID 1) due.
''' </summary>
<Collection("jutyu")>
Public Class AutoOrderTimerTests
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
        UtilSymeren.WriteDB("Delete * From OrderByReport")
        DataBase.dbEnvironment.Update()
        fx.MainForm.processingDic.Clear()
        fx.MainForm.lastExecTimeDic.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fx.EmptyMarket()
    End Sub

    Private Shared Function Stored(orderId As String) As DataRow
        Dim ds As DataSet = UtilSymeren.ReadDB("Select * From OrderByReport", "OrderByReport")
        Return ds.Tables(0).Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) CStr(r("OrderID")).Trim() = orderId)
    End Function

    ''' <summary>One tick of the timer, raised on a thread-pool thread, waited for here.</summary>
    Private Sub RunOneTick()
        ' The timer as frmMain_Load makes it. OperationLog hands its request for the hidden LogBrowser
        ' to the window's thread: this one, which has its handle and pumps its messages during the tick.
        fx.MainForm.Timer = New Timers.Timer(60 * 1000)
        Dim browser As PropertyInfo = GetType(frmMain).GetProperty("LogBrowser", BindingFlags.Instance Or BindingFlags.NonPublic)
        browser.SetValue(fx.MainForm, Activator.CreateInstance(browser.PropertyType))
        Assert.NotEqual(IntPtr.Zero, fx.MainForm.Handle)

        Dim handler As MethodInfo = GetType(frmMain).GetMethod("Timer_Elapsed", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim tick = Threading.Tasks.Task.Run(Sub() handler.Invoke(fx.MainForm, {fx.MainForm.Timer, Nothing}))
        Dim deadline As Date = Now.AddMinutes(3)
        Do Until tick.Wait(20) OrElse Now > deadline
            Application.DoEvents()
        Loop
        Assert.True(tick.IsCompleted)
    End Sub

    <Fact>
    Public Sub OneTickFetchesPrintsAndMailsTheNewOrders()
        JutyuFixture.UseSmtp()
        With DataBase.dbEnvironment.Environment
            .MailCheckFlg01 = True
            ' 自動処理: fetch, print the delivery slips, send the confirmation mails.
            .OOrderProcAutoFlg = True
            .OOrderProcState = 1
        End With
        ' Minutes, as the FBA orders window sets it.
        Parameters.FBAOrderTimeout = 10
        ' No due time stored yet: the first tick runs at once.
        UtilSymeren.WriteDB("Delete * From exemanage Where ExecID = 1")
        fx.MarketOrder("503-5000000-0000000", "SKU-T0", "古川 一郎")
        fx.TakenEarlier()
        fx.MarketOrder("503-5000001-0000001", "SKU-T1", "新井 花子")
        fx.MarketOrder("503-5000002-0000002", "SKU-T2", "青木 次郎")
        fx.MarketOrder("503-5000003-0000003", "SKU-T3", "石田 三郎", "AFN")
        RunOneTick()

        For Each id As String In {"503-5000001-0000001", "503-5000002-0000002"}
            Assert.True(CBool(Stored(id)("isDeliverySheetPrint")), id)
            Assert.True(CBool(Stored(id)("isOrderMailSend")), id)
        Next
        Assert.Null(Stored("503-5000000-0000000"))
        Assert.Equal("FBA", CStr(Stored("503-5000003-0000003")("Status")))
        Assert.Equal(2, Directory.GetFiles(Path.Combine(fx.DataDir, "mail", "buyer@example.com")).Length)
        ' The next due time is stored and the timer runs again.
        Assert.True(CDate(UtilSymeren.ReadDB("Select ExecTime From exemanage Where ExecID = 1", "exemanage").Tables(0).Rows(0)(0)) > Now)
        Assert.True(fx.MainForm.Timer.Enabled)
        fx.MainForm.Timer.Dispose()
    End Sub

    <Fact>
    Public Sub TimedMailAndOrderChecksAloneStillFetchTheOrders()
        ' Only 確認メール送信 and 受注処理 at set times (MailCheckFlg03, 04), both due now.
        With DataBase.dbEnvironment.Environment
            .MailCheckFlg01 = False
            .MailCheckFlg02 = False
            .MailCheckFlg03 = True
            .MailCheckTime03 = CDate(TimeString)
            .MailCheckFlg04 = True
            .MailCheckTime04 = CDate(TimeString)
            .OOrderProcAutoFlg = False
        End With
        Parameters.FBAOrderTimeout = 10
        fx.MarketOrder("503-5000004-0000004", "SKU-T4", "松本 四郎")
        fx.TakenEarlier()
        fx.MarketOrder("503-5000005-0000005", "SKU-T5", "松本 五郎")
        RunOneTick()

        Assert.NotNull(Stored("503-5000005-0000005"))
        fx.MainForm.Timer.Dispose()
    End Sub
End Class
