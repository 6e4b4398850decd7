Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports Symeren

''' <summary>
''' The self-ship orders window (frmJutyu) opened as frmMain's 注文管理 button opens it, with its
''' events raised as a user raises them: keys on the lists, selecting an order, 受注 from the backend
''' stand-in, the print buttons and 閉じる.
''' </summary>
<Collection("jutyu")>
Public Class JutyuFormTests
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture
    ''' <summary>
    ''' The window under test, set only by Open; Ctl and Member read it, so calling them before Open
    ''' fails with a null reference.
    ''' </summary>
    Private form As frmJutyu

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
        ' BackgroundWorker reports back to the thread that started it through this context.
        If Not TypeOf SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then
            ' Without a Windows Forms context here, the worker would raise RunWorkerCompleted on a
            ' pool thread rather than on this test thread, where the window and its controls are
            ' made; a context already in place is kept.
            SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        End If
        ' Each test starts from an empty order table, so list counts such as the three in lstOrder
        ' count only the orders that test adds.
        UtilSymeren.WriteDB("Delete * From OrderByReport")
        DataBase.dbEnvironment.Update()
        ' No fetch has run in this main window yet.
        fx.MainForm.processingDic.Clear()
        fx.MainForm.lastExecTimeDic.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes every open window, the report preview and dialogs included, then handles the
        ' messages that closing posts before the next test opens its own window.
        JutyuFixture.CloseForms()
        Application.DoEvents()
    End Sub

    ''' <summary>As frmMain.btnJutyu_Click: New frmJutyu(Me), remembered in Jutyu, shown.</summary>
    Private Sub Open()
        form = New frmJutyu(fx.MainForm)
        fx.MainForm.Jutyu = form
        form.Show()
        ' Handles the messages posted while showing, so the lists are filled before a test reads
        ' or asserts on them.
        Application.DoEvents()
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
        ' Searches nested containers too, so controls on the tab pages are found; Single throws
        ' when the name is missing or appears twice.
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Function Member(Of T)(name As String) As T
        ' Reads a non-public instance property by name, for components such as BackgroundWorker1
        ' and CellReport1 that are not in Controls; with a wrong name GetProperty gives Nothing
        ' and the call throws.
        Return CType(GetType(frmJutyu).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), T)
    End Function

    ''' <summary>
    ''' Raises the control's event as Windows does (OnClick / OnKeyDown). A message box that the
    ''' handler opens (its error path) is closed and fails the test with its text.
    ''' </summary>
    Friend Shared Sub Raise(c As Control, method As String, e As EventArgs)
        Dim shown As New List(Of String)
        ' The handler runs synchronously below; a message box it opens runs a modal message loop,
        ' and this Windows Forms timer ticks inside that loop every 200 ms, which is how the box
        ' is seen and closed while the handler still waits on it.
        Using watch As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler watch.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                        ' The box's text is gathered from all its private string fields joined by
                        ' spaces, so the failure message shows whatever text the box holds.
                        shown.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                            Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
                        f.Close()
                    Next
                End Sub
            watch.Start()
            ' The method is looked up on Control, so only its protected On methods such as OnClick
            ' and OnKeyDown can be named; the same EventArgs object is passed, so a test can read
            ' its Handled flag afterwards.
            GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
            ' Handles what the handler posted before the timer is disposed at End Using, which
            ' stops further ticks.
            Application.DoEvents()
        End Using
        ' Fails when any box appeared, with every text caught joined by " | ".
        Assert.True(shown.Count = 0, "message box: " & String.Join(" | ", shown))
    End Sub

    ''' <summary>Clicks a tab of tbcSelles: 0 注文データ, 1 納品書, 2 宛名ラベル, 3 受注連絡, 4 発送連絡, 5 出荷通知, 6 保留.</summary>
    Private Sub ShowTab(index As Integer)
        Ctl(Of TabControl)("tbcSelles").SelectedIndex = index
        ' Setting SelectedIndex only switches the page; raising Click as well runs the window's
        ' own tab-click handling, as a user's click would.
        Raise(Ctl(Of Control)("tbcSelles"), "OnClick", EventArgs.Empty)
    End Sub

    Private Sub Click(name As String)
        ' Unlike JutyuFixture.Click, which answers message boxes, this fails the test on any box,
        ' through Raise.
        Raise(Ctl(Of Control)(name), "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>An order as the report import stores it: one goods line per "SKU:title".</summary>
    Private Shared Sub AddOrder(orderId As String, receiver As String, ParamArray goods As String())
        Dim order As ReportOrder = Nothing
        For i As Integer = 0 To goods.Length - 1
            ' Each goods string is split on colons and only the first two pieces are used:
            ' "SKU-P2A:三四郎" gives SKU SKU-P2A and name 三四郎; text after a second colon is dropped.
            Dim r As New OrderByReport With {
                .OrderID = orderId, .OrderGoodsID = orderId & "-" & i, .OrderReceptDate = Now.AddMinutes(-goods.Length + i),
                .SKU = goods(i).Split(":"c)(0), .GoodsName = goods(i).Split(":"c)(1), .Price = 1280, .ShippingPrice = 350, .Count = 1,
                .EMail = "buyer@example.com", .CustomerName = receiver, .ReceiverName = receiver, .Address1 = "千代田1-1",
                .City = "千代田区", .Pref = "東京都", .Post = "100-0001", .Country = "JP"}
            ' The first line creates the order and later lines are appended to it; with no goods
            ' the order stays Nothing and Save throws.
            If order Is Nothing Then order = New ReportOrder(r) Else order.AddOrder(r)
        Next
        ' Save must report success, or the test stops here before the window is opened.
        Assert.True(order.Save())
    End Sub

    ''' <summary>The order's row in the database, or Nothing.</summary>
    Private Shared Function Stored(orderId As String) As DataRow
        Dim ds As DataSet = UtilSymeren.ReadDB("Select * From OrderByReport", "OrderByReport")
        ' The whole table is read and compared after trimming, so a stored ID with trailing spaces
        ' still matches; Nothing means the order was not stored.
        Return ds.Tables(0).Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) CStr(r("OrderID")).Trim() = orderId)
    End Function

    ''' <summary>Every text cell of every sheet of the report document, saved as a workbook.</summary>
    Private Function ReportTexts(doc As Object) As List(Of String)
        ' A fresh name per call, so several reports saved in one test do not overwrite each other.
        Dim saved As String = Path.Combine(fx.WorkDir, Guid.NewGuid().ToString("N") & ".xls")
        ' doc is late bound, so Save is resolved at run time on the report document.
        doc.Save(saved)
        Dim texts As New List(Of String)
        Using fs As New FileStream(saved, FileMode.Open, FileAccess.Read)
            ' Read back with NPOI as an .xls (HSSF) workbook; only string cells are collected, so
            ' numbers and blanks are skipped.
            Dim wb As New HSSFWorkbook(fs)
            For s As Integer = 0 To wb.NumberOfSheets - 1
                ' Texts come in sheet, row, then cell order, which the picking list test relies on
                ' when it compares positions with IndexOf.
                For Each row As IRow In wb.GetSheetAt(s)
                    For Each cell As ICell In row
                        If cell.CellType = CellType.String Then texts.Add(cell.StringCellValue)
                    Next
                Next
            Next
        End Using
        Return texts
    End Function

    Private Function OrderIds(list As ListBox) As List(Of String)
        ' Every item must be a ReportOrder, or the cast throws.
        Return list.Items.Cast(Of ReportOrder)().Select(Function(o) o.OrderID).ToList()
    End Function

    <Fact>
    Public Sub KeysOnTheListsSelectAllAndExtendTheSelection()
        AddOrder("249-0000001-0000001", "山田 太郎", "SKU-1:本その1")
        AddOrder("249-0000002-0000002", "佐藤 花子", "SKU-2:本その2")
        AddOrder("249-0000003-0000003", "鈴木 一郎", "SKU-3:本その3")
        Open()

        Dim lstOrder As ListBox = Ctl(Of ListBox)("lstOrder")
        Assert.Equal(3, lstOrder.Items.Count)
        ' The selection is reset to the first item alone, whatever Open selected, so Shift+Down
        ' has a known start.
        lstOrder.ClearSelected()
        lstOrder.SelectedIndex = 0
        Dim shiftDown As New KeyEventArgs(Keys.Shift Or Keys.Down)
        Raise(lstOrder, "OnKeyDown", shiftDown)
        Assert.Equal({0, 1}, lstOrder.SelectedIndices.Cast(Of Integer)().ToArray())
        ' Handled by the window, so the list box does not move the selection once more.
        Assert.True(shiftDown.Handled)
        Dim ctrlA As New KeyEventArgs(Keys.Control Or Keys.A)
        Raise(lstOrder, "OnKeyDown", ctrlA)
        Assert.Equal(3, lstOrder.SelectedItems.Count)
        Assert.True(ctrlA.Handled)

        ' The delivery sheet list shares the handler.
        Dim lstOrderSheet As ListBox = Ctl(Of ListBox)("lstOrderSheet")
        ' The sheet list is read only after its tab is shown; none of the three orders is printed
        ' yet, so all three are listed.
        ShowTab(1)
        Assert.Equal(3, lstOrderSheet.Items.Count)
        Raise(lstOrderSheet, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
        Assert.Equal(3, lstOrderSheet.SelectedItems.Count)
    End Sub

    <Fact>
    Public Sub ShiftDownInTheTrackingNumberBoxExtendsTheShippingList()
        ' The carrier whose mail template the shipping tab starts with (設定: クロネコDM便).
        DataBase.dbEnvironment.Environment.DeliveryMailDefault = UtilSymeren.DELIVERY_YAMATO
        For Each id As String In {"249-0100001-0000001", "249-0100002-0000002", "249-0100003-0000003"}
            ' id.Substring(4, 7) takes the middle group: "249-0100001-0000001" gives SKU
            ' SKU-0100001, one distinct SKU per order.
            AddOrder(id, "山田 太郎", "SKU-" & id.Substring(4, 7) & ":本")
            ' Sheet printed and confirmation mailed: the order waits for its shipping mail.
            ReportOrder.update(id, True, False, True, False, "", "")
        Next
        Open()
        ShowTab(4)
        Dim lstShippingMail As ListBox = Ctl(Of ListBox)("lstShippingMail")
        Assert.Equal(3, lstShippingMail.Items.Count)
        ' On opening the tab the first order alone is selected, which is the start Shift+Down
        ' extends from.
        Assert.Equal({0}, lstShippingMail.SelectedIndices.Cast(Of Integer)().ToArray())

        ' The keys go to the tracking number box, not to the list, yet the list's selection grows.
        Raise(Ctl(Of TextBox)("txtShipmentNo"), "OnKeyDown", New KeyEventArgs(Keys.Shift Or Keys.Down))

        Assert.Equal({0, 1}, lstShippingMail.SelectedIndices.Cast(Of Integer)().ToArray())
    End Sub

    <Fact>
    Public Sub EnterOnATrackingNumberStoresTheShippingMailAsWritten()
        DataBase.dbEnvironment.Environment.DeliveryMailDefault = UtilSymeren.DELIVERY_YAMATO
        DataBase.dbEnvironment.Environment.DeliveryGreeting = "[[購入者氏名]] 様"
        ' The apostrophe in the name is the point here: doubling it is how SQL literals escape it,
        ' so the assertions check that the stored mail and title keep the name as typed.
        AddOrder("249-0200001-0000001", "O'Brien Tom", "SKU-Q1:本")
        ReportOrder.update("249-0200001-0000001", True, False, True, False, "", "")
        Open()
        ShowTab(4)

        Ctl(Of TextBox)("txtShipmentNo").Text = "1234-5678"
        Raise(Ctl(Of TextBox)("txtShipmentNo"), "OnKeyDown", New KeyEventArgs(Keys.Enter))

        Dim stored As String = ReportOrder.getShippingMail("249-0200001-0000001")
        Assert.StartsWith("O'Brien Tom 様", stored)
        ' Line ends are compared as LF only, since a RichTextBox keeps its text with LF line
        ' breaks.
        Assert.Equal(stored.Replace(vbCrLf, vbLf), Ctl(Of RichTextBox)("txtShipmentBody").Text.Replace(vbCrLf, vbLf))
        Assert.DoesNotContain("O''Brien", ReportOrder.getShippingMailTitle("249-0200001-0000001"))
    End Sub

    <Fact>
    Public Sub SelectingAnOrderShowsIt()
        ' The delivery sheet starts with the buyer's name.
        DataBase.dbEnvironment.Environment.OSGreeting = "[[購入者氏名]] 様"
        AddOrder("249-1000001-0000001", "山田 太郎", "SKU-1:吾輩は猫である")
        AddOrder("249-1000002-0000002", "佐藤 花子", "SKU-2:坊っちゃん")
        Open()

        ' The order not shown yet.
        Dim lstOrder As ListBox = Ctl(Of ListBox)("lstOrder")
        ' With two orders and exactly one selected on opening, Single finds the other; selecting
        ' it changes the selection, so the window's selection handling runs.
        Dim other As ReportOrder = lstOrder.Items.Cast(Of ReportOrder)().Single(Function(o) Not lstOrder.SelectedItems.Contains(o))
        lstOrder.ClearSelected()
        lstOrder.SelectedItem = other
        Application.DoEvents()
        Dim shown As String = Ctl(Of RichTextBox)("txtMailBody").Text
        ' TostringAll gives the text expected in the mail body box for that order.
        Assert.Equal(other.TostringAll().Replace(vbCrLf, vbLf), shown.Replace(vbCrLf, vbLf))
        Assert.Contains(other.OrderID, shown)

        ' On the 納品書 tab the selected order's delivery sheet is shown.
        Dim lstOrderSheet As ListBox = Ctl(Of ListBox)("lstOrderSheet")
        ShowTab(1)
        other = lstOrderSheet.Items.Cast(Of ReportOrder)().Single(Function(o) Not lstOrderSheet.SelectedItems.Contains(o))
        lstOrderSheet.ClearSelected()
        lstOrderSheet.SelectedItem = other
        Application.DoEvents()
        Dim address As String = "", name As String = "", body As String = ""
        ' getNohinsho is given empty address, name and body; the body it gives back for that order
        ' is what the sheet box must show.
        Sales.getNohinsho(other, address, name, body)
        Dim sheet As String = Ctl(Of RichTextBox)("txtOrderSheet").Text
        Assert.Equal(body.Replace(vbCrLf, vbLf), sheet.Replace(vbCrLf, vbLf))
        Assert.StartsWith(other.CustomerName & " 様", sheet)
    End Sub

    ''' <summary>Lets the order fetch run on BackgroundWorker1 until the window has taken its result.</summary>
    Private Sub WaitForTheFetch()
        Dim worker As BackgroundWorker = Member(Of BackgroundWorker)("BackgroundWorker1")
        Dim btnRecieve As Button = Ctl(Of Button)("btnRecieve")
        Dim deadline As Date = Now.AddSeconds(120)
        ' Waits while the worker is busy or the button is still disabled, up to 120 seconds;
        ' DoEvents lets RunWorkerCompleted run on this thread through the context set in the
        ' constructor.
        Do While (worker.IsBusy OrElse Not btnRecieve.Enabled) AndAlso Now < deadline
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        ' One more pass handles what the completion posted; the asserts then fail if the deadline
        ' came first.
        Application.DoEvents()
        Assert.False(worker.IsBusy)
        Assert.True(btnRecieve.Enabled)
    End Sub

    <Fact>
    Public Sub ReceiveTakesTheOrdersOfTheNewReportsFromTheBackend()
        fx.MarketOrder("503-1111111-1111111", "SKU-OLD", "古川 一郎")
        ' The first order's report counts as taken, so the 受注 that follows fetches only newer
        ' reports.
        Dim earlier As Long = fx.TakenEarlier()
        ' A new order comes in after that.
        fx.MarketOrder("503-2222222-2222222", "SKU-NEW", "新井 花子")
        Open()

        Click("btnRecieve")
        WaitForTheFetch()

        ' The new order is stored and the old one is not, and LastReportID has moved past the
        ' earlier report.
        Assert.NotNull(Stored("503-2222222-2222222"))
        Assert.Null(Stored("503-1111111-1111111"))
        Assert.True(Parameters.LastReportID > earlier)
        ' RunWorkerCompleted shows the new order.
        Assert.Contains("503-2222222-2222222", OrderIds(Ctl(Of ListBox)("lstOrder")))
        ' One new order, counted in the received box.
        Assert.Equal("1", Ctl(Of TextBox)("txtRecMail").Text)
        ' The job's running mark is released, so the next 受注 may run.
        Assert.Equal(0, fx.MainForm.processingDic("GET_ORDER_REPORT_DATA_SHIPPING"))
    End Sub

    <Fact>
    Public Sub GetAllOrdersTakesEveryOrderOfTheChosenDaysAgain()
        fx.MarketOrder("503-3333333-3333333", "SKU-A", "青木 一郎")
        fx.MarketOrder("503-4444444-4444444", "SKU-B", "石田 花子")
        Dim earlier As Long = fx.TakenEarlier()
        Open()

        ' frmZenJutu asks for the days: 2, then 受注開始.
        Using answer As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler answer.Tick,
                Sub()
                    Dim dlg As frmZenJutu = Application.OpenForms.OfType(Of frmZenJutu)().FirstOrDefault()
                    If dlg Is Nothing Then Return
                    ' Ticks until the dialog exists; stopping the timer first makes it act only
                    ' once.
                    answer.Stop()
                    CType(dlg.Controls.Find("cmbDays", True).Single(), ComboBox).SelectedItem = "2"
                    ' While btnGetAllMail's handler is still running, this tick picks the days and
                    ' clicks 受注開始 on the dialog.
                    GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dlg.Controls.Find("btnJutyu", True).Single(), {EventArgs.Empty})
                End Sub
            answer.Start()
            ' The click stays inside the Using, so the answer timer is alive while the dialog is
            ' open.
            Click("btnGetAllMail")
        End Using
        Assert.Equal(2, form.ZenjutyDays)
        WaitForTheFetch()

        ' Both orders, though their report was taken before.
        Assert.NotNull(Stored("503-3333333-3333333"))
        Assert.NotNull(Stored("503-4444444-4444444"))
        ' The all-orders fetch leaves LastReportID where TakenEarlier put it.
        Assert.Equal(earlier, Parameters.LastReportID)
        Assert.Equal(2, Ctl(Of ListBox)("lstOrder").Items.Count)
    End Sub

    <Fact>
    Public Sub PickingListPrintsTheGoodsOfTheWaitingOrders()
        AddOrder("249-2000001-0000001", "山田 太郎", "SKU-P1:こころ")
        ' The second order has two goods lines, which makes it the one multi-item order the
        ' heading counts.
        AddOrder("249-2000002-0000002", "佐藤 花子", "SKU-P2A:三四郎", "SKU-P2B:それから")
        Open()
        ShowTab(1)

        Click("btnPickingList")

        Dim doc = Member(Of JalvoRia.VBReport.CellReport)("CellReport1").Document
        Assert.NotNull(doc)
        ' The document is read late bound; its first view is the picking list sheet.
        Assert.Equal("ピッキングリスト", doc.ViewData(0).sheetName)
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is frmPreview AndAlso f.Visible)
        Dim texts As List(Of String) = ReportTexts(doc)
        Assert.Contains("SKU-P1", texts)
        Assert.Contains("複数注文 1件", texts)
        ' The one-item order comes before the heading, the two goods lines of the other after it.
        Assert.True(texts.IndexOf("SKU-P1") < texts.IndexOf("複数注文 1件"))
        Assert.True(texts.IndexOf("複数注文 1件") < texts.IndexOf("SKU-P2A"))
        Assert.True(texts.IndexOf("複数注文 1件") < texts.IndexOf("SKU-P2B"))
    End Sub

    <Fact>
    Public Sub PrintMakesTheSelectedDeliverySheetsAndMarksThemPrinted()
        ' The address label is printed on the sheet.
        DataBase.dbEnvironment.Environment.OSMargePrint = True
        AddOrder("249-3000001-0000001", "山田 太郎", "SKU-S1:こころ")
        AddOrder("249-3000002-0000002", "佐藤 花子", "SKU-S2:三四郎")
        Open()
        ShowTab(1)
        Dim lstOrderSheet As ListBox = Ctl(Of ListBox)("lstOrderSheet")
        lstOrderSheet.ClearSelected()
        ' Only the second order is selected, so exactly one sheet is made.
        lstOrderSheet.SelectedItem = lstOrderSheet.Items.Cast(Of ReportOrder)().Single(Function(o) o.OrderID = "249-3000002-0000002")

        Click("btnPrint")

        Dim doc = Member(Of JalvoRia.VBReport.CellReport)("CellReport1").Document
        Assert.Equal(1, doc.ViewData.Count)
        Assert.Equal("納品書", doc.ViewData(0).sheetName)
        Assert.Contains("佐藤 花子 様", ReportTexts(doc))
        Assert.True(CBool(Stored("249-3000002-0000002")("isDeliverySheetPrint")))
        Assert.True(CBool(Stored("249-3000002-0000002")("isShippingLavelPrint")))
        Assert.False(CBool(Stored("249-3000001-0000001")("isDeliverySheetPrint")))
        ' The printed order leaves the list of sheets still to print.
        Assert.Equal({"249-3000001-0000001"}, OrderIds(lstOrderSheet).ToArray())
    End Sub

    <Fact>
    Public Sub NoPrintMovesTheSelectedOrderOnWithoutASheet()
        AddOrder("249-4000001-0000001", "山田 太郎", "SKU-N1:こころ")
        Open()
        ShowTab(1)
        ' The only order is selected before the button is clicked.
        Ctl(Of ListBox)("lstOrderSheet").SelectedIndex = 0

        Click("btnNoPrint")

        Assert.True(CBool(Stored("249-4000001-0000001")("isDeliverySheetPrint")))
        Assert.Empty(Ctl(Of ListBox)("lstOrderSheet").Items)
        ' No report document is made for it.
        Assert.Null(Member(Of JalvoRia.VBReport.CellReport)("CellReport1").Document)
    End Sub

    <Fact>
    Public Sub AddressLabelsPrintTheUnlabelledOrdersAndMarkThem()
        DataBase.dbEnvironment.Environment.OSLabelPrintSheet = 10
        AddOrder("249-5000001-0000001", "山田 太郎", "SKU-L1:こころ")
        AddOrder("249-5000002-0000002", "佐藤 花子", "SKU-L2:三四郎")
        Open()

        Click("btnAddressLetterPrint")

        Dim doc = Member(Of JalvoRia.VBReport.CellReport)("CellReport1").Document
        Assert.NotNull(doc)
        Dim texts As List(Of String) = ReportTexts(doc)
        ' Labels put a full-width space before 様, unlike the half-width one on the delivery sheet.
        Assert.Contains("山田 太郎　様", texts)
        Assert.Contains("佐藤 花子　様", texts)
        Assert.True(CBool(Stored("249-5000001-0000001")("isShippingLavelPrint")))
        Assert.True(CBool(Stored("249-5000002-0000002")("isShippingLavelPrint")))
    End Sub

    <Fact>
    Public Sub QuitClosesTheWindowAndFrmMainForgetsIt()
        Open()
        Click("btnQuit")
        ' Either a disposed or a hidden window passes; frmMain's Jutyu must be cleared in both
        ' cases.
        Assert.True(form.IsDisposed OrElse Not form.Visible)
        Assert.Null(fx.MainForm.Jutyu)
    End Sub
End Class
