' Lists the orders stored with status 'FBA', runs a manual FBA order fetch in the background, and
' sends order-confirmation mails built from an editable template. init reloads the list, sales
' total and unsent count from OrderByReport, and most actions call it again afterwards.
' btnJutyu_Click checks the last fetch date and, with SP-API OAuth, the parent form's execution
' condition before it starts BackgroundWorker1. DoWork calls UtilSymeren.getFBAOrder while
' blinkTimer drives ProgressChanged to blink LabelInfo; RunWorkerCompleted or btnCancel_Click then
' re-enables the controls and reports the report type finished to MainFrm. Mail sending runs
' createMailBody and ReplaceTag for each order, then FBAOrderMailBatchSend, which writes
' successful sends back through ReportOrder.update.
Imports System.ComponentModel
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Data.OleDb
Imports System.Threading
Imports Symeren.DataBase
Imports ICSharpCode.SharpZipLib.Core
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Web
Imports System.Web.Script.Serialization
Imports VBReport.Shared
Imports ICSharpCode.SharpZipLib.GZip
Imports System.Globalization.CultureInfo
Imports VBReport.Document
Imports VBReport.Viewer
Imports Newtonsoft.Json.Schema


Namespace Symeren
Public Class frmJutyuFBA

    ''' <summary>
    ''' Raised by FBAOrderMailBatchSend with status text; being Shared, any handler receives
    ''' messages from every instance.
    ''' </summary>
    Public Shared Event Message(msg As String)
    ''' <summary>
    ''' Used to clear the parent's FBAJutyu reference on close and to check or finish the shipments
    ''' report run.
    ''' </summary>
    Public MainFrm As frmMain                 '親フォーム

    Public Sub New(_MainFrm As frmMain)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MainFrm = _MainFrm

    End Sub

    ''' <summary>
    ''' Persists the timeout on closing; frmJutyuFBA_Load restores it after init.
    ''' </summary>
    Private Sub frmJutyuFBA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Parameters.FBAOrderTimeout = numTimeout.Value
    End Sub

    Private Sub frmJutyuFBA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        init()
        numTimeout.Value = Parameters.FBAOrderTimeout
    End Sub

    ''' <summary>
    ''' Resets both cancel flags, reloads FBA orders newest first, and sums Price × Count over every
    ''' goods line. For example, lines of 1200×2 and 800×1 add 3200 to the total. If ReadDB returns
    ''' Nothing, the label shows 0 orders and 0 yen.
    ''' </summary>
    Public Sub init()
        UtilSymeren.isGetOrderFBACancel = False
        isCanceled = False
        lstOrder.Items.Clear()
        lblInfo.Text = ""
        Dim ds As DataSet = UtilSymeren.ReadDB(
            "Select * From OrderByReport Where Status = 'FBA' ORDER BY OrderByReport.OrderReceptDate DESC", "OrderByReport")
        Dim totalSales As Integer
        Dim NotSendCount As Integer = 0
        If Not ds Is Nothing Then
            Dim r As DataRow
            For Each r In ds.Tables(0).Rows
                Dim order As New ReportOrder(r)
                For Each g As OrderReportGoods In order.OrderGoodsList
                    totalSales += g.Price * g.Count
                Next
                lstOrder.Items.Add(order)

                ' Orders not yet mailed are counted for the 未送信 label.
                If Not order.isOrderMailSend Then NotSendCount += 1
            Next
        End If
        ' Selecting the first row raises SelectedIndexChanged, which fills txtMailBody with that
        ' order's details.
        If lstOrder.Items.Count > 0 Then
            lstOrder.SelectedIndex = 0
        End If
        lblInfo.Text = lstOrder.Items.Count & "注文　売上合計：" & totalSales & "円"

        lblNotYetSendMail.Text = "未送信" & NotSendCount & "件"

        ''自動メール送信設定
        txtTitle.Text = Parameters.FBAOrderMailTitle
        txtMsg.Text = Parameters.FBAOrderMailBody
    End Sub

    Private Sub lstOrder_SelectedIndexChanged(sender As Object, e As EventArgs) _
            Handles lstOrder.SelectedIndexChanged
        ' With several rows selected, txtMailBody keeps its previous text.
        If lstOrder.SelectedItems.Count <= 1 Then
            If Not IsNothing(lstOrder.SelectedItem) Then
                txtMailBody.Text = CType(lstOrder.SelectedItem, ReportOrder).TostringAll
            End If
        End If
    End Sub

    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString)
        End Try
    End Sub

    Private Sub frmSales_Closed(ByVal sender As Object, ByVal e As EventArgs) _
            Handles Me.Closed
        ' Releases the parent form's reference to this instance.
        MainFrm.FBAJutyu = Nothing
    End Sub

    Private Sub btnSakujo_Click(sender As Object, e As EventArgs) Handles btnSakujo.Click
        Try
            ' Selected items are copied first, because removing from lstOrder.Items while
            ' enumerating SelectedItems would change the collection being iterated.
            Dim list = New List(Of ReportOrder)
            For Each order As ReportOrder In lstOrder.SelectedItems
                list.Add(order)
            Next
            For i As Integer = 0 To list.Count - 1
                ReportOrder.Delite(list(i).OrderID)
                lstOrder.Items.Remove(list(i))
            Next
            ' Reloading from the database also rebuilds the totals and the unsent count.
            Me.init()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString)
        End Try
    End Sub

    Private Sub btnIkkatuSakujo_Click(sender As Object, e As EventArgs) Handles btnIkkatuSakujo.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Deletes every listed order, selected or not; the list box is untouched until init,
            ' so enumerating Items directly is fine.
            For Each order As ReportOrder In lstOrder.Items
                ReportOrder.Delite(order.OrderID)
                Application.DoEvents()
            Next
            txtMailBody.Text = ""
            Me.init()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnJutyu_Click(sender As Object, e As EventArgs) Handles btnJutyu.Click
        Try
            ' Refuses when the last fetch ended more than 30 days ago. For example, an end date 31
            ' days back is refused, while exactly 30 days is still allowed, because the test is
            ' strictly greater.
            If Now.Subtract(Parameters.FBAEndDate) > New TimeSpan(30, 0, 0, 0) Then
                MsgBox("まだ1回も受注してないか、前回の受注から30日以上" & vbCrLf &
                       "経過しているためFBAの受注処理ができません。" & vbCrLf &
                       "まずは全注文取得を行ってください。", MsgBoxStyle.Exclamation, "確認")
                EnabledAll()
                Exit Sub
            End If

            lblNotYetSendMail.Text = ""
            ' The form itself stays enabled so the Cancel button, re-enabled next, can be clicked
            ' during the fetch.
            DisabledAll(False)
            btnCancel.Enabled = True
            UtilSymeren.FBAOrderTimeout = numTimeout.Value
            ' The execution-condition check runs only when SP-API OAuth is on; a False result
            ' means this report type is already running or waiting.
            If UtilSymeren.SpApiOAuthFlag And Not MainFrm.CheckReportExecCondition("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL") Then
                '既に実行中かどうかの確認
                MsgBox("既にFBA受注が実行中か待機時間中です。しばらく時間を空けて再実行をお願いします。", MsgBoxStyle.Information, "確認")
                EnabledAll()
                Exit Sub
            End If

            Try
                ' RunWorkerAsync throws if the worker is busy, and the handler below then restores
                ' the controls and reports the report type finished.
                BackgroundWorker1.RunWorkerAsync()
            Catch ex As Exception
                MsgBox("FBA手動受注エラー" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "FBA受注エラー")
                EnabledAll()
                If UtilSymeren.SpApiOAuthFlag Then
                    MainFrm.SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
                End If
                ErrorLog("Ex at btnJutyu_Click: " & ex.ToString, True)
            End Try

        Catch ex As Exception
            MsgBox("FBA手動受注エラー" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "FBA受注エラー")
            ErrorLog("Ex at btnJutyu_Click2: " & ex.ToString, True)
            EnabledAll()
        End Try
    End Sub

    ''' <summary>
    ''' With isFormInclude True, the whole form is disabled as well, as while frmFBAZenJutu is open.
    ''' </summary>
    Sub DisabledAll(Optional isFormInclude As Boolean = True)
        btnJutyu.Enabled = False
        btnZenjutyu.Enabled = False
        btnCancel.Enabled = False
        btnSakujo.Enabled = False
        btnIkkatuSakujo.Enabled = False
        numTimeout.Enabled = False
        btnMsgSend.Enabled = False
        btnMsgAutoSend.Enabled = False
        btnMsgSave.Enabled = False
        btnDispPreview.Enabled = False
        btnMsgRestore.Enabled = False
        btnQuit.Enabled = False
        If isFormInclude Then Me.Enabled = False
    End Sub

    Sub EnabledAll()
        Me.Enabled = True
        btnJutyu.Enabled = True
        btnZenjutyu.Enabled = True
        btnCancel.Enabled = True
        btnSakujo.Enabled = True
        btnIkkatuSakujo.Enabled = True
        numTimeout.Enabled = True
        btnMsgSend.Enabled = True
        btnMsgAutoSend.Enabled = True
        btnMsgSave.Enabled = True
        btnDispPreview.Enabled = True
        btnMsgRestore.Enabled = True
        btnQuit.Enabled = True
    End Sub

    Private Sub btnZenjutyu_Click(sender As Object, e As EventArgs) Handles btnZenjutyu.Click
        Try
            DisabledAll()
            lblNotYetSendMail.Text = ""

            UtilSymeren.FBAOrderTimeout = numTimeout.Value

            ' The controls stay disabled after this handler returns; they are re-enabled here only
            ' when an exception occurs.
            Dim f = New frmFBAZenJutu(Me)
            f.Show()
            Application.DoEvents()


        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString)
        End Try
    End Sub

    Private Sub frmJutyuFBA_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Width = 690


        If Not Parameters.isSPAPI Then
            MsgBox("SP-API登録されていません。" & vbCrLf &
                   "操作マニュアルの第１章を参考にSP-API登録を行ない、情報設定でSP-API詳細登録を行なってください。", MsgBoxStyle.OkOnly, "確認メッセージ")
        End If

    End Sub

    ''' <summary>
    ''' isCanceled makes RunWorkerCompleted skip its cleanup, since this handler already stops the
    ''' timer, reports the report type finished and re-enables the controls. EnabledAll runs even
    ''' when no fetch is in progress.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            If BackgroundWorker1.IsBusy Then
                isGetOrderFBACancel = True
                isCanceled = True
                BackgroundWorker1.CancelAsync()
                blinkTimer?.Stop()
                SetResult("キャンセルしました。")

                If UtilSymeren.SpApiOAuthFlag Then
                    MainFrm.SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
                End If
            End If
            EnabledAll()
        Catch ex As Exception
            ErrorLog("Ex at btnCancel_Click: " & ex.ToString, True)
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the mail-settings panel by animating the width in 38-pixel steps, then snapping to a
    ''' fixed size. For example, expanding from 690 runs 9 steps (w = 690 … 994), which reaches
    ''' 1032; the width is then set to 1000 and the button to 472.
    ''' </summary>
    Private Sub btnMsgAutoSend_Click(sender As Object, e As EventArgs) Handles btnMsgAutoSend.Click
        If Me.Width >= 1000 Then
            Do While Me.Width > 620
                Me.Width -= 38
                btnMsgAutoSend.Left -= 14
            Loop
            Me.Width = 620
            btnMsgAutoSend.Left = 375
        Else
            For w As Integer = Me.Width To 999 Step 38
                Me.Width += 38
                btnMsgAutoSend.Left += 14
            Next
            Me.Width = 1000
            btnMsgAutoSend.Left = 472
        End If
    End Sub

    Private Sub btnMsgSave_Click(sender As Object, e As EventArgs) Handles btnMsgSave.Click
        ' Answering Yes leaves the empty branch and saves nothing. Answering No falls through to
        ' the next check, so the template is saved anyway.
        If txtTitle.Text = "" AndAlso MsgBoxResult.Yes =
                MsgBox("タイトルが入力されていません。保存を中止しますか？", MsgBoxStyle.YesNo, "FBA自動メール送信") Then
        ElseIf txtMsg.Text = "" AndAlso MsgBoxResult.Yes =
                MsgBox("本文が入力されていません。保存を中止しますか？", MsgBoxStyle.YesNo, "FBA自動メール送信") Then
        Else
            Parameters.FBAOrderMailTitle = txtTitle.Text
            Parameters.FBAOrderMailBody = txtMsg.Text
        End If
    End Sub

    Private Sub btnMsgRestore_Click(sender As Object, e As EventArgs) Handles btnMsgRestore.Click
        ' Restores the default template; tags such as [[購入者氏名]] are filled per order by setGoods
        ' and ReplaceTag when the mail is built.
        txtTitle.Text = "【○○書店】[[購入者氏名]] 様 ご注文ありがとうございました"
        txtMsg.Text =
            "[[購入者氏名]] 様" & vbCrLf & vbCrLf &
            "この度はAmazonマーケットプレイス出品商品をご注文いただき、" & vbCrLf &
            "まことにありがとうございます。" & vbCrLf & vbCrLf &
            "■　ご注文内容" & vbCrLf &
            "-----------------------------------------------------------------" & vbCrLf &
            "○ご注文商品" & vbCrLf &
            "[[商品名]]" & vbCrLf &
            "○商品発送先" & vbCrLf &
            "[[発送先住所]]" & vbCrLf &
            "[[発送先氏名]] 様" & vbCrLf & vbCrLf &
            "-----------------------------------------------------------------" & vbCrLf & vbCrLf &
            "また機会があればよろしくお願いします" & vbCrLf

    End Sub

    ''' <summary>
    ''' Each selected order gets a subject and body built from the current template text, with "?"
    ''' turned into "-". The value "1" passed to createMailBody becomes the [[荷物番号]] and [[追跡番号]]
    ''' values.
    ''' </summary>
    Private Sub btnMsgSend_Click(sender As Object, e As EventArgs) Handles btnMsgSend.Click
        Try
            If lstOrder.Items.Count < 1 Then Exit Sub
            btnMsgSend.Enabled = False
            Dim list = New List(Of ReportOrder)
            For Each order As ReportOrder In lstOrder.SelectedItems
                If lstOrder.SelectedItems.Count = 1 Then
                    order.Subject = txtTitle.Text.Replace("?", "-")
                    order.MailBody = txtMsg.Text.Replace("?", "-")
                    order.MailBody = createMailBody(order, CStr(1))
                Else
                    order.Subject = txtTitle.Text.Replace("?", "-")
                    order.MailBody = txtMsg.Text.Replace("?", "-")
                    order.MailBody = createMailBody(order, CStr(1))
                End If
                order.Subject = ReplaceTag(order.Subject, order)
                list.Add(order)
            Next
            ' Only the selected orders are passed on; already-mailed ones are dropped inside.
            FBAOrderMailBatchSend(list)
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString)
        Finally
            btnMsgSend.Enabled = True
        End Try
    End Sub

    Private Sub FBAOrderMailBatchSend(Orders As List(Of ReportOrder))
        Me.Cursor = Cursors.WaitCursor
        lblNotYetSendMail.Text = ""

        ' A Nothing argument becomes an empty list, so the count check below ends the call.
        If Orders Is Nothing Then Orders = New List(Of ReportOrder)

        ' Orders flagged as already mailed are removed by matching the list-box instances, which
        ' are the same objects collected from SelectedItems.
        For Each order As ReportOrder In lstOrder.Items
            If order.isOrderMailSend Then
                Orders.Remove(order)
            End If
        Next
        If Orders.Count = 0 Then
            RaiseEvent Message("メール送信済みなので送信せず（FBA受注）")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If


        Dim list As List(Of IMail) = New List(Of IMail)

        For Each order As ReportOrder In Orders
            ' An empty subject falls back to a fixed thank-you subject.
            If order.Subject = "" Then
                order.Subject = "ご注文ありがとうございました"
            End If
            list.Add(order)
        Next

        ' Only orders in the returned success list are flagged and saved, with their other flags
        ' passed unchanged. Failed sends stay unsent and are counted again on the next init.
        Dim succeed As ArrayList = UtilSymeren.MailBatchSend(list)

        For Each order As ReportOrder In succeed
            order.isOrderMailSend = True
            ReportOrder.update(order.OrderID,
                               order.isDeliverySheetPrint,
                               order.isShippingLavelPrint,
                               order.isOrderMailSend,
                               order.isShippingMailSend,
                               order.ShippingMail,
                               order.ShippingMailTitle)
        Next

        RaiseEvent Message("FBA受注連絡メールを" & succeed.Count & "通送りました。")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the body from txtMsg, not from Order.MailBody, falling back to a built-in template
    ''' when the text box is empty. It then fills the goods, the other tags and the shipment number
    ''' in that order, and appends the signature.
    ''' </summary>
    Private Function createMailBody(Order As ReportOrder, strShipmentNo As String) As String
        Dim txt As String = txtMsg.Text.Replace("?", "-")
        If txt = "" Then
            txt = "[[購入者氏名]] 様" & vbCrLf & vbCrLf &
                      "この度はAmazonマーケットプレイス出品商品をご注文いただき、" & vbCrLf &
                      "まことにありがとうございます。" & vbCrLf & vbCrLf & vbCrLf & vbCrLf &
                      "■　ご注文内容" & vbCrLf &
                      "-----------------------------------------------------------------" & vbCrLf &
                      "○ご注文商品" & vbCrLf &
                      "[[商品名]]" & vbCrLf &
                      "○商品発送先" & vbCrLf &
                      "[[発送先住所]]" & vbCrLf &
                      "[[発送先氏名]] 様" & vbCrLf & vbCrLf &
                      "-----------------------------------------------------------------" & vbCrLf & vbCrLf &
                      "また機会があればよろしくお願いします" & vbCrLf
        End If

        ' The implicit return variable starts as Nothing, which concatenation treats as an empty
        ' string, so the result begins with the template text.
        createMailBody = createMailBody & txt & vbCrLf

        createMailBody = setGoods(Order, createMailBody)
        createMailBody = ReplaceTag(createMailBody, Order)

        createMailBody = createMailBody.Replace("[[荷物番号]]", strShipmentNo)
        createMailBody = createMailBody.Replace("[[追跡番号]]", strShipmentNo)
        ' The mail signature from the environment settings follows after two line breaks.
        createMailBody = createMailBody & vbCrLf & vbCrLf & dbEnvironment.Environment.MailSigneture
    End Function

    ''' <summary>
    ''' Shows each selected order's subject and body in its own message box and sends nothing,
    ''' though Subject and MailBody are left set on the order objects.
    ''' </summary>
    Private Sub btnDispPreview_Click(sender As Object, e As EventArgs) Handles btnDispPreview.Click
        Try
            If lstOrder.Items.Count < 1 Then Exit Sub

            Dim list = New List(Of ReportOrder)
            For Each order As ReportOrder In lstOrder.SelectedItems
                order.Subject = txtTitle.Text.Replace("?", "-")
                order.Subject = ReplaceTag(order.Subject, order)
                order.MailBody = txtMsg.Text.Replace("?", "-")
                order.MailBody = createMailBody(order, CStr(1))
                list.Add(order)
                MsgBox(order.Subject & vbCrLf & order.MailBody)
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 経過時間により、点滅させる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Runs on the worker thread. The one-second timer fires blinkTimerEvent on a thread-pool
        ' thread, which calls ReportProgress, and ProgressChanged toggles LabelInfo to make it
        ' blink until getFBAOrder returns.
        blinkTimer = New Timers.Timer
        blinkTimer.Interval = 1000
        blinkTimer.AutoReset = True
        AddHandler blinkTimer.Elapsed, AddressOf blinkTimerEvent

        '経過時間テキストを点滅
        blinkTimer.Enabled = True
        '注文FBA処理
        Dim i As Integer = UtilSymeren.getFBAOrder(0)
        blinkTimer.Enabled = False
        ' A count of zero or less is reported as no orders; UI updates go through Invoke because
        ' this runs off the UI thread.
        If 0 < i Then
            Invoke(New SetResultDeligate(AddressOf SetResult), CStr(i) & "件受注しました。")
        Else
            Invoke(New SetResultDeligate(AddressOf SetResult), "注文はありませんでした。")
        End If


        ' Replaces the field with a one-shot timer that clears the result text 3 seconds later,
        ' after the worker has completed.
        blinkTimer = New Timers.Timer
        blinkTimer.Interval = 3000
        blinkTimer.AutoReset = False
        AddHandler blinkTimer.Elapsed, AddressOf blinkTimerEvent2
        '経過時間テキストを点滅
        blinkTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Set by btnCancel_Click and cleared by RunWorkerCompleted, which skips its cleanup that one
    ''' time.
    ''' </summary>
    Private isCanceled As Boolean = False

    Private blinkTimer As Timers.Timer

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) _
        Handles BackgroundWorker1.RunWorkerCompleted
        ' After a cancel, init is not run here, so the list is not reloaded.
        If isCanceled Then
            isCanceled = False
            Exit Sub
        End If

        ' Exceptions thrown inside DoWork arrive here through e.Error rather than at
        ' RunWorkerAsync.
        If e.Error IsNot Nothing Then
            blinkTimer?.Stop()
            SetResult("")
            MsgBox("FBA手動受注エラー" & vbCrLf & e.Error.Message, MsgBoxStyle.Exclamation, "FBA受注エラー")
            ErrorLog("Ex at BackgroundWorker1_DoWork: " & e.Error.ToString, True)
        End If

        ' Reports finished the same report type that btnJutyu_Click checks through
        ' CheckReportExecCondition.
        If UtilSymeren.SpApiOAuthFlag Then
            MainFrm.SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
        End If

        EnabledAll()
        ' Reloads the list so newly fetched orders appear.
        init()
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) _
        Handles BackgroundWorker1.ProgressChanged

        Try


            ' Alternates LabelInfo between empty and "受注処理中…" on each tick, which produces the
            ' blink. Errors are swallowed, so a failed toggle does not stop the fetch.
            If String.IsNullOrEmpty(CStr(Invoke(New GetResultDeligate(AddressOf GetResult)))) Then
                Invoke(New SetResultDeligate(AddressOf SetResult), "受注処理中…")

            Else
                Invoke(New SetResultDeligate(AddressOf SetResult), "")
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Delegates used with Invoke to read and write LabelInfo on the UI thread.
    ''' </summary>
    Public Delegate Function GetResultDeligate() As String
    Public Delegate Sub SetResultDeligate(txt As String)

    Private Function GetResult() As String
        Return LabelInfo.Text
    End Function

    Private Sub SetResult(txt As String)
        LabelInfo.Text = txt
    End Sub

    ''' <summary>
    ''' The Elapsed event's arguments are dropped through VB's relaxed delegate conversion.
    ''' </summary>
    Private Sub blinkTimerEvent()
        BackgroundWorker1.ReportProgress(0, "")
    End Sub

    Private Sub blinkTimerEvent2()
        Invoke(New SetResultDeligate(AddressOf SetResult), "")
    End Sub

    ''' <summary>
    ''' If the form closes mid-fetch, the worker is cancelled and the report type is reported
    ''' finished.
    ''' </summary>
    Private Sub frmJutyuFBA_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If BackgroundWorker1.IsBusy Then
            BackgroundWorker1.CancelAsync()
            If UtilSymeren.SpApiOAuthFlag Then
                MainFrm.SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
            End If
        End If

    End Sub


End Class
End Namespace
