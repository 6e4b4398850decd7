' Pulls shipment and order reports through the UtilAzure helpers, parses them into orders, stores
' those orders and mails notices about them. getOrder asks for one report's status over a date
' window. It then splits the tab-separated report into OrderByReport rows, groups them with
' ReportOrder.setOrders, registers customers, updates goods, saves the orders and moves
' Parameters.FBAEndDate forward. getOrderMWS builds a list of report IDs, finds
' Parameters.LastReportID in it and hands the reports after it to getOrderByMWSReport. Both runs
' create the shared SendMailKeitaiList before orders are saved, let SendMailKeitai drain it and
' then reset it to Nothing.
Imports Symeren.CoreComponent.Mail
Imports Symeren.DataBase
Namespace Symeren
Partial Public Class UtilSymeren

#Region "受注関連"
    '１件取得する場合
    Private Shared Sub getOrder()

        ' blnIsAll is True only when Days is positive. Then the window is counted back from now;
        ' otherwise it resumes from the stored FBAEndDate, and mobile mail is queued only in that
        ' second case.
        Dim blnIsAll As Boolean
        If Days > 0 Then
            blnIsAll = True
        End If

        ' 開始日+ 終了日を決定する
        Dim mdtStartDate As DateTime
        Dim mdtEndDate As DateTime
        If blnIsAll Then
            mdtStartDate = Now.Subtract(New TimeSpan(Days, 0, 0, 0))
        Else
            mdtStartDate = Parameters.FBAEndDate
            ' An unset FBAEndDate equals the default DateTime, so the window falls back to the
            ' last 24 hours.
            If mdtStartDate = Nothing Then
                mdtStartDate = Now.Subtract(New TimeSpan(1, 0, 0, 0))
            End If
        End If

        ' SP-API試験運用
        '　Requestを作成して投げて、0になったら、DDBからデータを取得。
        '  ①作成したレポートIDを取得
        '  ②作成したレポートIDをDDBから取得
        '   ２－１　成功した場合"_DONE_,レポートID"
        '   ２－２　DDB内にレポートIDが存在しない場合または、失敗した場合は、nullが返る
        '  ③レポートステータスを解析します
        '   ３－１　レポートデータが成功の場合、LastReportIDを更新する。
        '   ３－２　レポートデータが正常に取得できていない場合、処理を更新せず終了。

        '注文取得

        mdtEndDate = Now

        '初期化
        Dim strStatusId As String = String.Empty
        Dim strStatus As String = String.Empty
        Dim strReportId As String
        Dim b_fordebug As Boolean = False

        Try
            If SpApiOAuthFlag = True Then
                'SP-APIの場合'日付指定のヘルプが古すぎる。日付を期間内に検索する対応を行う。
                '一度のリクエストで許可していないため、再帰的にリクエストしてステータスIdを取得する。
                '注文APIは
                '取得開始日時　：取得開始を日時を設定します。 
                '取得終了日時　：取得終了を日時を設定します。　取得期間は最大30日よりも長い期間を指定することはできません。
                '仮に条件に合うデータが取得終了日時にも発生した場合、それは次のセッションの取得開始日時に合致します。または、作成したデータを通知するための次の通知条件を満たします
                'したがって、例外BadRquestとして送り返され、Amazonサービスは要求を拒否します。
                '意訳するとFBAの場合、データを取得してから生成する場合もあるため1リクエストは一日単位で行う必要がある為
                '手動で分割するコントロールを行えるようにしないと、レポ作成が間に合わない。
                '基本、ランタイムの範囲は1日単位でAPIをコールし、Amazonに負荷をかけないようにする必要がある。

                ' 開始日＋終了日を決定する
                If mdtStartDate < mdtEndDate.AddMonths(-1) Then
                    ' The window is capped at one month. If the start is 45 days ago, the end
                    ' becomes start plus one month minus one day, about 15 days ago, and
                    ' b_fordebug records the cut so the empty-result case below can move
                    ' FBAEndDate to this end.
                    mdtEndDate = mdtStartDate.AddMonths(1).AddDays(-1)
                    b_fordebug = True
                End If
                'リクエストする前に現地時間を世界標準時刻にする。

                mdtStartDate = TimeZoneInfo.ConvertTimeToUtc(mdtStartDate)
                ' Both bounds are treated as local time and converted to UTC before the request.
                mdtEndDate = TimeZoneInfo.ConvertTimeToUtc(mdtEndDate)

                ErrorLog("[SP-API] getOrder() Days:" + Days.ToString + ", isAll:" + blnIsAll.ToString + ", StartDate:" + mdtStartDate.ToString + ", EndDate:" + mdtEndDate.ToString, True)
                ' An exception in either branch is only logged, which leaves strStatusId empty, so
                ' the status check below ends the run.
                strStatusId = UtilAzure.ExcuteGetReportStatusIdMwsApi("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL", mdtStartDate, mdtEndDate)
                '成功した場合、"_DONE_,レポートID"の形で返ってくる。

            Else
                strStatusId = UtilAzure.ExcuteGetReportStatusIdMwsApi("_GET_AMAZON_FULFILLED_SHIPMENTS_DATA_", mdtStartDate, mdtEndDate)
            End If

        Catch ex As Exception
            ErrorLog("ExcuteGetReportStatusIdMwsApi()で例外が発生 " & ex.Message, True)

        End Try

        '取得したステータスIdの判定
        '取得したデータが、"DONE"（OK）"CANCEL_REQUESTED"(キャンセルされた)"IN_PROGRESS"(生成中)かを判定する。
        '"DONE"で返ってきた場合にデータが格納されているため、レポートIDを取得して処理をする。
        If Not String.IsNullOrEmpty(strStatusId) AndAlso strStatusId.Contains(",") Then
            ' The first comma-separated part is the status and the second is the report ID; any
            ' further parts are ignored. Without a comma both stay unset and the run ends at the
            ' next check.
            strStatus = strStatusId.Split(",")(0)
            strReportId = strStatusId.Split(",")(1)
        End If

        '自動発火に対応させるため、取得タイミングをコントロールできるようにする。
        If Not "DONE".Equals(strStatus) And Not "_DONE_".Equals(strStatus) Then
            ErrorLog("getOrder() Reportのステータスが[" + strStatus + "]または、取得できないため、処理を終了。 Status&ReportId:" + strStatusId, True)
            isFinishGetOrder = True
            Exit Sub
        End If
        ErrorLog("getOrder() got report. statusId:" + strStatusId, True)

        If strReportId <> "" Then
            ' A fresh mail list for this run; AddSendingList appends to it while orders are saved.
            SendMailKeitaiList = New List(Of CoreComponent.Mail.SendMailInfo)()
            Dim strOrderReport As String = String.Empty
            Try
                strOrderReport = UtilAzure.ExcuteGetReportStringMwsApi(strReportId)
            Catch ex As Exception
                ' Leaving here stores no order and keeps FBAEndDate unchanged.
                ErrorLog("getOrder() Report内容時に例外が発生したため処理を終了。 ReportId:" + strReportId, True)
                isFinishGetOrder = True
                Exit Sub
            End Try

            Dim lstOrder As New List(Of OrderByReport)
            ' The first LF-delimited line is passed to OrderByReport.setHeader before any row
            ' object is built.
            OrderByReport.setHeader(strOrderReport.Split(vbLf)(0))

            ' Starts at the default DateTime and ends as the latest reporting_date among parsed
            ' rows; it stays at the default if no row parses.
            Dim dtmLastReportDateTime As DateTime

            ErrorLog("[SP-API] OrderReport.Length: " & strOrderReport.Length, True)

            For Each reportLine As String In strOrderReport.Split(vbLf)
                ' Skips lines with fewer than two tab fields, such as a trailing empty line, and
                ' the header row whose first field is "amazon-order-id".
                If reportLine.Split(vbTab).Length > 1 AndAlso reportLine.Split(vbTab)(0) <> "amazon-order-id" Then
                    Dim oOrderByReport As OrderByReport
                    Try
                        ' A row whose constructor throws is logged and skipped, and the remaining
                        ' rows are still read.
                        oOrderByReport = New OrderByReport(reportLine)
                    Catch iEx As Exception
                        '一行の異常は他に影響ないように処理する
                        ErrorLog("Exception :" & iEx.Message, True)
                        Continue For
                    End Try

                    If oOrderByReport.reporting_date > dtmLastReportDateTime Then '出荷日が大きいものを残す
                        dtmLastReportDateTime = oOrderByReport.reporting_date
                    End If

                    lstOrder.Add(oOrderByReport)
                End If
            Next

            ErrorLog("getOrder() extract order is done. OrderReport.Split(vbLf).Length:" & strOrderReport.Split(vbLf).Length.ToString, True)

            '同Orderだけどアイテムの異なるものをまとめる
            Dim OrderDic As Dictionary(Of String, ReportOrder) = ReportOrder.setOrders(lstOrder)
            ' Builds a Customer for each grouped order and copies its CustomerID onto the order;
            ' on failure the order keeps its previous CustomerID and is still saved later.
            For Each kvOrder As KeyValuePair(Of String, ReportOrder) In OrderDic
                Dim oOrder As ReportOrder = kvOrder.Value
                Try
                    Dim oCustomer As New Customer(oOrder)
                    oOrder.CustomerID = oCustomer.CustomerID
                Catch ex As Exception
                    '顧客登録エラーは注文には影響無いため処理する
                    ErrorLog("顧客登録エラー " & ex.ToString(), False)
                End Try
            Next

            ErrorLog("getOrder() update mdb is done. OrderDic.Count:" & OrderDic.Count.ToString, True)

            Dim rems As New List(Of String)
            ' 在庫が０の場合の不整合払拭コード追加 Start 2014/04/04
            For Each Order As KeyValuePair(Of String, ReportOrder) In OrderDic
                ' OrderInfoUpdate runs for every grouped order before any save; DoEvents keeps the
                ' window responsive during long loops.
                dbGoods.OrderInfoUpdate(Order.Value)
                Application.DoEvents()
            Next
            ErrorLog("getOrder() check order with no-stock prodct db is done.", True)
            For Each r As String In rems
                OrderDic.Remove(r)
            Next
            ErrorLog("getOrder() remove rems from prodct db is done. rems.Count:" & rems.Count.ToString, True)

            Dim intOrderCount As Integer
            For Each order As KeyValuePair(Of String, ReportOrder) In OrderDic
                ' Only orders whose Save returns True are counted. They are queued for mail only
                ' when mobile mail is enabled and the run resumed from FBAEndDate.
                If order.Value.Save Then
                    intOrderCount += 1
                    ' 携帯メール送信設定が有効な場合
                    If dbEnvironment.Environment.OMobileMailSend = True And blnIsAll = False Then
                        ' Add in sending mail list
                        AddSendingList(order.Value)
                    End If
                End If
                Application.DoEvents()
            Next

            ErrorLog("getOrder() update prodct db is done. OrderCount:" & intOrderCount.ToString, True)
            ' If the latest reporting_date is 10:00:00, FBAEndDate becomes 10:00:01 in UTC, so the
            ' next window starts just past the last row. The value is only ever moved forward
            ' here.
            If Parameters.FBAEndDate < dtmLastReportDateTime.AddSeconds(1) Then
                Parameters.FBAEndDate = dtmLastReportDateTime.AddSeconds(1).ToUniversalTime
            End If

            ' With a shortened window and nothing saved, FBAEndDate jumps to the UTC end of that
            ' window, so the next run moves on instead of asking for the same month again.
            If b_fordebug = True And intOrderCount <= 0 Then
                '更新のたびにエンドデートをすすめなかったので、元に戻す
                Parameters.FBAEndDate = mdtEndDate
                ErrorLog("[SP-API] getOrder() しばらく注文がなかったため、FBAEndDate を EndDateに更新しました" + mdtEndDate.ToString, False)
            End If
            ' Records the saved-order count, sends the queued mails, then drops the list.
            FBAOrdertotal = intOrderCount
            SendMailKeitai()
            SendMailKeitaiList = Nothing
        Else
            ErrorLog("getOrder() ReportIdが取得できませんでした", False)
        End If

        isFinishGetOrder = True
        ErrorLog("getOrder() end.", True)
    End Sub

    ''' <summary>
    ''' Sends the queued mails in order over one SMTP connection, retrying a failed item on a new
    ''' connection. retryCount resets after each success, so one mail gets three retries. They wait
    ''' 1+10, 1+20 and 1+30 seconds, and a fourth failure reports the error and abandons the rest of
    ''' the list.
    ''' </summary>
    Private Shared Sub SendMailKeitai()
        If SendMailKeitaiList Is Nothing OrElse SendMailKeitaiList.Count = 0 Then
            Return
        End If
        Dim retryCount As Integer = 0
        Dim oSmtpMailSending As SmtpMailSending = UtilSymeren.CreateSmtpMailSending()
        Dim mail As SendMailInfo = Nothing
        Try
            For i As Integer = 0 To SendMailKeitaiList.Count - 1
                Try
                    mail = SendMailKeitaiList.Item(i)
                    oSmtpMailSending.Send(mail)
                    Application.DoEvents()
                    retryCount = 0
                Catch ex As Exception
                    oSmtpMailSending.Dispose()
                    Application.DoEvents()
                    Threading.Thread.Sleep(1000)
                    retryCount += 1
                    If retryCount > 3 Then
                        ErrorHandler.ProcessError(ex, "メール送信に失敗しました。" & vbCrLf & "設定値が正しい場合、" & vbCrLf & "大量にメールを送付すると、メールサーバがエラーを返す可能性があります。" & vbCrLf & "時間をおいて再送してください。", "送信メール情報 " + mail.ToString())
                        Exit For
                    End If
                    ' Decrementing i cancels the loop's increment, so the same mail is tried
                    ' again.
                    i -= 1
                    Application.DoEvents()
                    Threading.Thread.Sleep(10000 * retryCount)
                    ' A new connection replaces the one disposed above; Finally disposes whichever
                    ' connection is current.
                    oSmtpMailSending = UtilSymeren.CreateSmtpMailSending()
                End Try
            Next
        Catch ex As Exception
            ' Catches what the inner handler cannot, such as CreateSmtpMailSending throwing during
            ' a retry; mail may still be Nothing here, hence the null-conditional call.
            ErrorHandler.ProcessError(ex, "メール送信に失敗しました。" & vbCrLf & "設定値を見直し、詳細設定画面のメール送信テストを行ってください。", "送信メール情報 " + mail?.ToString())
        Finally
            If oSmtpMailSending IsNot Nothing Then
                oSmtpMailSending.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' 指定した日数（0指定なら全件）で過去注文を取得する
    ''' </summary>
    Public Shared Sub getOrderMWS(ByVal Days As Integer, Optional ByVal isAll As Boolean = False)
        Dim intOrderCount As Integer
        Dim isStartOrdered As Boolean
        Dim StartTime As DateTime
        ' Passed as the limit to every report ID list request below.
        Dim intLimitCount As Integer = 90
        Dim isReceivedNewReport As Boolean = False
        Application.DoEvents()


        Dim OrderReports As List(Of OrderReport)
        ' The minimum gap, in milliseconds, between the starts of two successive list requests.
        Dim internalMs As Integer = 44 * 1000 'intervalミリ秒数する。ターゲット秒数=44秒(分散させるため)
        ' For 30 or 15 days, requests one day at a time from Days back to 1, waiting before each
        ' call but the first. With 15 days that is 15 calls and 14 waits, at least 616 seconds.
        If Days = 30 Or Days = 15 Then
            OrderReports = New List(Of OrderReport)()
            For i As Integer = Days To 1 Step -1
                If i < Days Then
                    'sleep処理
                    While StartTime.AddMilliseconds(internalMs).CompareTo(Date.Now) > 0  'Amazon負荷平準化処理
                        System.Threading.Thread.Sleep(500)
                    End While
                End If
                Try
                    StartTime = Date.Now
                    ' A failed day is logged and skipped, so its report IDs may be missing from
                    ' the list.
                    OrderReports.AddRange(UtilAzure.CreateOrderReport(UtilAzure.ExcuteSpApiGetReportIdList(intLimitCount, i, 1)))
                Catch ex As Exception
                    ErrorLog("レポートIDリスト分割取得で例外発生。処理継続するがID欠損の可能性あり。 Day:" & Days & ", i:" & i & ", " & ex.Message, True)
                End Try
            Next
        Else
            ' A single request; a positive Days is widened by one day, so 7 asks for 8, while 0 is
            ' passed unchanged.
            OrderReports = UtilAzure.ExcuteGetReportIdListMwsApi(intLimitCount, IIf(Days > 0, Days + 1, Days))
        End If

        'Amazon負荷平準化
        Dim isFirst As Boolean = True
        ' isFirst stays True unless the stored LastReportID appears in the fetched list.
        Dim cLastReportID As Long = Parameters.LastReportID
        For Each report In OrderReports
            If report.ReportID = cLastReportID Then
                isFirst = False
                Exit For
            End If
        Next
        Application.DoEvents()
        ' When the stored ID is missing, not isAll and not in day-split mode, looks further back
        ' one day per call for Days+2 through Days+13. Each batch goes to the front of the list,
        ' and the search stops once the stored ID shows up.
        If isFirst AndAlso Not isAll AndAlso Not String.IsNullOrEmpty(cLastReportID) AndAlso Not (Days = 30 Or Days = 15) Then
            ErrorLog("レポートIDリスト追加取得 start. Day: " & Days & ", LastReportID: " & cLastReportID, True)
            For i As Integer = 2 To 13
                Dim addOrderReports As New List(Of OrderReport)()
                While StartTime.AddMilliseconds(internalMs).CompareTo(Date.Now) > 0  'Amazon負荷平準化処理
                    System.Threading.Thread.Sleep(500)
                End While
                Try
                    StartTime = Date.Now
                    addOrderReports.AddRange(UtilAzure.CreateOrderReport(UtilAzure.ExcuteSpApiGetReportIdList(intLimitCount, Days + i, 1)))
                    OrderReports.InsertRange(0, addOrderReports)
                Catch ex As Exception
                    ErrorLog("レポートIDリスト追加取得で例外発生。処理継続するがID欠損の可能性あり。 Day:" & Days & ", i:" & i & ", " & ex.Message, True)
                End Try
                'Amazon負荷平準化
                For Each report In addOrderReports
                    If report.ReportID = cLastReportID Then
                        isFirst = False
                        Exit For
                    End If
                Next
                If Not isFirst Then
                    Exit For '既に取得済みのレポートまで来たので終了
                End If
            Next
            ErrorLog("レポートIDリスト追加取得 end. isFirst: " & isFirst, True)
        End If
        Application.DoEvents()

        SendMailKeitaiList = New List(Of CoreComponent.Mail.SendMailInfo)()

        If isAll Then
            ' Converting the short date string back gives today's midnight, so Begintime is
            ' midnight Days days ago.
            Dim mdtStartDate As DateTime = Now.ToShortDateString
            Dim Begintime As DateTime = mdtStartDate.Subtract(New TimeSpan(Days, 0, 0, 0))
            For Each orderReport In OrderReports
                ' Once a report starting at or after Begintime is met, it and every later report
                ' in the list are processed, with a one-second pause after each.
                If orderReport.StartTime >= Begintime Then
                    isStartOrdered = True
                End If
                If isStartOrdered Then
                    intOrderCount += getOrderByMWSReport(orderReport.ReportID, Begintime, isAll)
                    ' LastReportID is advanced after every processed report, so a later normal run
                    ' resumes after the last one handled.
                    Parameters.LastReportID = orderReport.ReportID
                    System.Threading.Thread.Sleep(1000)
                    Application.DoEvents()

                    isReceivedNewReport = True
                End If
            Next
        ElseIf isFirst Then

            'レポートの中にレポートIDが存在していない
            If OrderReports.Count > 0 Then
                RaiseEvent Message("注文IDが見つからなかったので、受注しませんでした。")
                RaiseEvent Message("自己発送の注文があるのに、このメッセージが連続で表示される場合は、")
                RaiseEvent Message("「受注」ボタンの左下にある「全注文取得」で一度過去の注文を取得し、")
                RaiseEvent Message("しばらくしてから「受注」をしてください。")
                Dim tmp As String
                For i As Integer = 1 To OrderReports.Count
                    tmp = tmp & OrderReports(i - 1).ReportID & ","
                Next
                RaiseEvent Message("S:LastReportID'" & Parameters.LastReportID & "' 注文IDリスト　" & tmp) 'GetOrder_FromReport2で戻り値によるイベント発生元を判別
            Else
                RaiseEvent Message("まだ、注文レポートが１件も存在しません。定期レポートが作成されるまでお待ちください。")
            End If

        Else
            Dim Begintime As DateTime
            ' With Days of zero or less, Begintime keeps the default DateTime value.
            If Days > 0 Then
                Dim mdtStartDate As DateTime = Now.ToShortDateString
                Begintime = mdtStartDate.Subtract(New TimeSpan(Days, 0, 0, 0))
            End If

            ' Reports are processed only after the one matching LastReportID; that matching report
            ' itself is skipped as already handled.
            For Each orderReport In OrderReports
                If isStartOrdered Then
                    intOrderCount += getOrderByMWSReport(orderReport.ReportID, Begintime, isAll)
                    Parameters.LastReportID = orderReport.ReportID
                    isReceivedNewReport = True
                ElseIf orderReport.ReportID = cLastReportID Then
                    isStartOrdered = True
                End If
            Next
        End If

        ' Sends the mails queued while the reports were processed.
        SendMailKeitai()
        SendMailKeitaiList = Nothing

        ' Reports the saved count. Otherwise it reports new reports with no orders, or that the
        ' stored ID was found but nothing followed it.
        If intOrderCount > 0 Then
            RaiseEvent Message(intOrderCount & "件受注しました。")
        ElseIf isReceivedNewReport Then
            RaiseEvent Message("受信した定期レポート内に、新しい注文はありませんでした。")
        ElseIf isStartOrdered Then
            RaiseEvent Message("新しい定期レポートはありませんでした。定期レポート設定の時間が経過するまでお待ちください。")
        End If

    End Sub


#End Region

End Class
End Namespace
