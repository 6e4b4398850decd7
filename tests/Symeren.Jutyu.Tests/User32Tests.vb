''' <summary>
''' The two jobs that call into user32 (stubs/Symeren/User32 on the X display): 通常出品's search of a code
''' that is already listed (frmError brought to the front by SetForegroundWindow), and the background upload
''' check that finds a feed with errors (its alert guarded by FindWindow).
''' </summary>
<Collection("jutyu")>
Public Class User32Tests
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
        ' BackgroundWorker (frmMWSUploadStatus's) reports back to the thread that started it through this context.
        If Not TypeOf SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then
            SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        End If
        UtilSymeren.WriteDB("Delete * From goods")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        UtilSymeren.SpApiOAuthFlag = False
        JutyuFixture.CloseForms()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closes the open message boxes (modal under Mono, on whichever thread showed them) with their OK and adds
    ''' their texts to shown; those whose text contains keep stay open.
    ''' </summary>
    Private Shared Sub CloseMessageBoxes(shown As List(Of String), Optional keep As String = Nothing)
        For Each f As Form In MessageBoxes()
            Dim text As String = MessageBoxText(f)
            If keep IsNot Nothing AndAlso text.Contains(keep) Then Continue For
            shown.Add(text)
            f.BeginInvoke(New MethodInvoker(Sub() f.AcceptButton.PerformClick()))
        Next
    End Sub

    Private Shared Function MessageBoxes() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
    End Function

    Private Shared Function MessageBoxText(f As Form) As String
        Return String.Join(" ", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
            Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f))))
    End Function

    ''' <summary>Pumps this thread's messages until done returns True or seconds have passed.</summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 60)
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > deadline
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
    End Sub

    <Fact>
    Public Sub SearchingAListedCodeShowsFrmErrorInFrontAndGoesOnToItsResult()
        ' No listings of the seller's from another test: they would show as its own offers.
        File.Delete(fx.MarketFile("listings.json"))
        File.WriteAllText(Path.Combine(fx.DataDir, "market", "catalog.json"),
            "[{""Asin"":""4101010013"",""Title"":""こころ (新潮文庫)"",""Ean"":""9784101010014"",""Isbn"":""4101010013""," &
            """Offers"":[{""SellerId"":""A2OTHER"",""Condition"":""Used"",""SubCondition"":""Good"",""Price"":300,""Shipping"":350}]}]", New UTF8Encoding(False))
        ' Listed already by this seller: the same code, condition 3 and an empty comment, shipped by the seller.
        UtilSymeren.WriteDB("Insert Into goods (Title, SKU, [Item-condition], [Item-note], [Product-id], Quantity, Media) Values ('こころ', 'SKU-LISTED', 3, '', '4101010013', 1, '')")
        ' 通常出品 opens only on the SP-API route.
        UtilSymeren.SpApiOAuthFlag = True
        UtilSymeren.SpApiRefreshToken = "Atzr|test-refresh-token"
        Dim form As New frmSyuppin(fx.MainForm) With {.isFBA = False}
        form.Show()
        Application.DoEvents()
        CType(form.Controls.Find("txtISBN", True).Single(), TextBox).Text = "4101010013"
        CType(form.Controls.Find("cmbCondition", True).Single(), ComboBox).SelectedIndex = 2

        ' The search waits until frmError is closed: seen in front (or after 30 s), it is closed with its OK.
        Dim inFront As Boolean = False
        Dim boxes As New List(Of String)
        Dim deadline As Date = Now.AddSeconds(30)
        Using watch As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler watch.Tick,
                Sub()
                    CloseMessageBoxes(boxes)
                    Dim dlg As frmError = form.FrmError
                    If dlg Is Nothing OrElse Not dlg.Visible Then Return
                    inFront = Form.ActiveForm Is dlg
                    If inFront OrElse Now > deadline Then
                        watch.Stop()
                        dlg.BeginInvoke(New MethodInvoker(Sub() dlg.AcceptButton.PerformClick()))
                    End If
                End Sub
            watch.Start()
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form.Controls.Find("btnSearch", True).Single(), {EventArgs.Empty})
        End Using

        Assert.True(boxes.Count = 0, "message box: " & String.Join(" | ", boxes))
        Assert.True(inFront)
        Assert.Null(form.FrmError)
        ' The search went on past the check: the lowest offer (300 + 350) is taken.
        Assert.Equal(650, form.TotalLowPrice)
        Assert.Equal("こころ (新潮文庫)", form.Controls.Find("txtTitle", True).Single().Text)
    End Sub

    ''' <summary>
    ''' frmMain as it stands after start-up, with its window: its constructor (which runs the licence check) is
    ''' not run, so the Form and the members that the upload check uses are made here; then its CheckTask thread
    ''' is started as frmMain_Load starts it.
    ''' </summary>
    Private Shared Function StartMain() As frmMain
        Dim main As frmMain = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(main, Nothing)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        GetType(frmMain).GetField("errorlist", flags).SetValue(main, New List(Of String))
        GetType(frmMain).GetField("threadQueue", flags).SetValue(main, New Concurrent.ConcurrentQueue(Of String))
        GetType(frmMain).GetField("THREAD_CMD_UPLOADSTATUS", flags).SetValue(main, "UpLoadStatus")
        GetType(frmMain).GetField("THREAD_CMD_QUIT", flags).SetValue(main, "QUIT")
        main.processingDic = New Concurrent.ConcurrentDictionary(Of String, Integer)
        main.lastExecTimeDic = New Concurrent.ConcurrentDictionary(Of String, Date)
        ' Its window, which Invoke needs.
        Dim window As IntPtr = main.Handle
        Dim checkTask As New Thread(Sub() GetType(frmMain).GetMethod("CheckTask", flags).Invoke(main, Nothing)) With {.IsBackground = True}
        checkTask.Start()
        Return main
    End Function

    ''' <summary>What Timer1_Tick queues for CheckTask after its news refresh: an upload check.</summary>
    Private Shared Sub QueueUploadCheck(main As frmMain)
        Queue(main).Enqueue(main.THREAD_CMD_UPLOADSTATUS)
    End Sub

    Private Shared Function Queue(main As frmMain) As Concurrent.ConcurrentQueue(Of String)
        Return CType(GetType(frmMain).GetField("threadQueue", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), Concurrent.ConcurrentQueue(Of String))
    End Function

    ''' <summary>A listing feed whose one row the backend rejects (a code not in the catalogue): its processing report has an error.</summary>
    Private Shared Sub UploadFeedWithError(sku As String)
        UtilSymeren.ExhibitUpload(New List(Of Goods) From {
            New Goods With {.SKU = sku, .ProductId = "4909999999999", .ProductIdType = 4, .CurrentPrice = 1500, .Quantity = 1,
                            .Condition = 11, .OverSeaShip = 11, .Comment = "", .Yobi = "", .HighPrice = 0}}, "EntryGoods.txt", False)
    End Sub

    <Fact>
    Public Sub UploadCheckFindingAnErrorAlertsOnceAndOpensTheUploadStatus()
        Const alert As String = "処理レポート確認でエラーが見つかりました"
        Dim notices As New Concurrent.ConcurrentQueue(Of String)
        Dim notice As Symeren.EventHandler = Sub(m) notices.Enqueue(m)
        AddHandler frmMain.Message, notice
        Dim main As frmMain = StartMain()
        Try
            UploadFeedWithError("SKU-ERR-1")
            QueueUploadCheck(main)
            WaitFor(Function() MessageBoxes().Any(Function(f) MessageBoxText(f).Contains(alert)))

            ' A second check finds another feed with errors while the alert is open: it shows no second alert.
            UploadFeedWithError("SKU-ERR-2")
            QueueUploadCheck(main)
            WaitFor(Function() notices.Where(Function(m) m.Contains(alert)).Count() = 2)
            WaitFor(Function() False, 3)
            Dim others As New List(Of String)
            CloseMessageBoxes(others, alert)
            Assert.Empty(others)
            Assert.Equal(2, notices.Where(Function(m) m.Contains(alert)).Count())
            Assert.Equal(1, MessageBoxes().Count)

            ' OK on the alert opens the upload status window.
            CloseMessageBoxes(others)
            WaitFor(Function() main.MWSUploadStatusFrm IsNot Nothing)
            Assert.IsType(Of frmMWSUploadStatus)(main.MWSUploadStatusFrm)
            Assert.True(main.MWSUploadStatusFrm.Visible)
            ' Its own fetch of the statuses, on its BackgroundWorker, ends before the next test draws.
            WaitFor(Function() main.processingDic(main.THREAD_CMD_UPLOADSTATUS) = 0)
        Finally
            RemoveHandler frmMain.Message, notice
            Queue(main).Enqueue(main.THREAD_CMD_QUIT)
        End Try
    End Sub
End Class
