' Runs the main form's startup checks, its timed order automation and the buttons that open its
' child windows. On first display, the Shown handler checks connectivity and SP-API settings,
' prepares the database, reads the listing-limit list, collects machine details and reports how
' long ago the last backup ran. The timer handler uses the four MailCheck flags, configured times
' and the exemanage table to decide when to fetch orders, print in batch and send confirmation
' mail. The button handlers keep at most one instance of each child form in form fields: they
' focus an open window or create a new one, and they pass the Jutyu reference to the settings form
' whichever opens second.
Option Explicit On

Imports System.Data
Imports System.Drawing
Imports System.Linq
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports System.Management
Imports System.Timers

Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Tries a second URL only when the first check fails, so the warning appears only if both
        ' fail. The message only warns; startup continues either way.
        Dim isInternet As Boolean = False
        isInternet = InternetCheck(UtilAzure.VendorUrl("https://www.apple.com/"))
        If isInternet = False Then
            isInternet = InternetCheck(UtilAzure.VendorUrl("https://www.vendor.example/"))
        End If
        If isInternet = False Then
            MsgBox("インターネットへの接続ができませんでした。" & vbCrLf & vbCrLf &
                    "ウィルスチェックやファイアウォールなどの" & vbCrLf &
                    "セキュリティを止めてください。",
                    MsgBoxStyle.SystemModal)
        End If

        ' A blank refresh token, or a failed connection test, opens the settings form so the user
        ' can redo SP-API setup before other features need it.
        If Parameters.SpApiRefreshToken = "" Then
            MsgBox("SP-API設定完了＝OFF。情報設定画面を開きますので、" & vbCrLf &
                    "もう一度SP-API承認を行なってください。",
                    MsgBoxStyle.OkOnly, "確認メッセージ")
            btnEnvironment_Click(sender, e)
        Else
            If Parameters.isTestNotPass = True Then
                MsgBox("情報設定画面を開きますので、もう一度SP-API接続テストを行なってください。" & vbCrLf &
                        "失敗する場合は操作マニュアルの第０章を参考にしてください。",
                        MsgBoxStyle.OkOnly, "確認メッセージ")
                btnEnvironment_Click(sender, e)
            End If
        End If

        ' isSPAPI becomes True only when a token exists and the test has passed. The listing
        ' buttons read it to decide whether to send the user to settings first. This handler never
        ' sets it back to False.
        If Parameters.SpApiRefreshToken <> "" And Not Parameters.isTestNotPass Then
            Parameters.isSPAPI = True
        End If

        ' These three calls run in this order, before anything below reads the database through
        ' ReadDB.
        AddAParametersTable()
        CreateBusinessDataBase()
        AlterNumberStoreJudge()

        Try
            ' The stored list is tab-separated. Empty pieces, such as those from a trailing tab,
            ' are skipped. Any error leaves the list empty, because it was cleared just before.
            Dim ArraysyuppinLimitList As String() = Parameters.SyuppinLimitList.Split(vbTab)
            SyuppinLimitList.Clear()
            For Each strLimit As String In ArraysyuppinLimitList
                If strLimit <> "" Then SyuppinLimitList.Add(strLimit)
            Next
        Catch ex As Exception
        End Try

        ' 使用メモリー　空きメモリー取得
        Dim strFreeMem As String = "？"
        Try
            ' Both figures divide bytes by 1,000,000 and round down, giving decimal megabytes. For
            ' example, 8,589,934,592 total bytes shows as 8589. If this fails, the "？" placeholder
            ' stays.
            strFreeMem = Math.Floor(CDbl(My.Computer.Info.AvailablePhysicalMemory.ToString()) / 1000000).ToString() & "/" & Math.Floor(My.Computer.Info.TotalPhysicalMemory / 1000000).ToString() & "MB"
        Catch ex As Exception
        End Try

        ' Windows　Versionﾁｪｯｸ
        Dim strFJVersion As String = "？"
        Try
            strFJVersion = System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion()
        Catch ex As Exception
        End Try

        ' CPUの種類　WindowsのCPUを取り出す
        Dim searcher As ManagementObjectSearcher
        Dim manObj As ManagementObject
        Dim strCPU As String = "？"
        ' Each Win32_Processor instance overwrites strCPU, so on a machine with several processors
        ' the last one's name is kept. A failed WMI query keeps "？".
        Try
            searcher = New ManagementObjectSearcher("SELECT * FROM Win32_Processor")

            For Each manObj In searcher.Get()
                strCPU = manObj("Name")
            Next manObj
        Catch ex As Exception
        End Try

        Dim strFreeC As String = "？"
        Dim strFreeCMax As String = "？"
        Try
            Dim c As System.IO.DriveInfo = New System.IO.DriveInfo("C")
            ' Sizes are divided by 1,000,000,000 and rounded down, giving whole decimal gigabytes.
            ' The warning threshold is 10*10*1000*1000 = 100,000,000 bytes of free space on drive
            ' C.
            strFreeC = Math.Floor(c.TotalFreeSpace / 1000000000).ToString()
            strFreeCMax = Math.Floor(c.TotalSize / 1000000000).ToString() & "GB"
            If c.TotalFreeSpace < (10 * 10 * 1000 * 1000) Then
                MsgBox("パソコンの動作に必要な最低限のハードディスクの空き容量がありません。" & vbCrLf & vbCrLf &
                       "このまま動作させるとデータの破損や消失が起きる可能性があります。",
                       MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "空き容量不足")
            End If
        Catch ex As Exception
        End Try

        Dim strFisc As String = Parameters.DangerousFeed.ToString()

        Dim strHtmlName As String = If(SystemName = 14, "infomk2.html", "infopro.html")
        ' The page name depends on SystemName. Hour, minute and second are appended without
        ' padding, so 9:05:07 gives "?957" and the URL differs between loads.
        wbrAmazonReport.Url = New Uri(UtilAzure.VendorUrl("https://www.vendorweb.example/app/") & strHtmlName & "?" & Now.Hour.ToString() & Now.Minute.ToString() & Now.Second.ToString())

        ' Backup未実行期間チェック
        Dim isExistRecord As Boolean = False
        ' A Nothing result is treated as "no backup record". When a DataSet comes back, its first
        ' row is read directly.
        Dim ds As DataSet = ReadDB("Select ExecTime From exemanage Where ExecID = 4", "exemanage")
        Dim intBackupPeriod As Integer = 0
        isExistRecord = False
        If Not ds Is Nothing Then
            Dim ExecTime As Date = ds.Tables(0).Rows(0).Item(0)
            ' Whole days between the stored ExecTime and now. Any positive value is logged as an
            ' "S:" message. Above 30 days, a warning is shown as well.
            intBackupPeriod = DateDiff(DateInterval.Day, ExecTime, Now())
            isExistRecord = True
        End If
        If intBackupPeriod > 0 Then
            RecieveMessage("S:前回バックアップから" & intBackupPeriod.ToString() & "日経過")
        End If
        If isExistRecord = True Then
            If intBackupPeriod > 30 Then
                RecieveMessage("前回のバックアップは" & intBackupPeriod.ToString() & "日前です。")
            End If
        Else
            RecieveMessage("一度もバックアップを取っていません。")
        End If

        ' ﾊﾞｰｼﾞｮﾝ番号の記録
        Try
            ' Reports the collected machine details in one "S:" message. Any value that could not
            ' be read appears as "？".
            RecieveMessage("S:メモリ " & strFreeMem & " HDD空き " & strFreeC & "/" & strFreeCMax & " CPU " & strCPU & " " & strFJVersion & " " & strFisc)
            Me.Text = getName() & String.Format(" (ユーザーID : {0})", Parameters.UserID)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handles Timer.Elapsed. It runs the automatic jobs whose trigger fired on this tick, then
    ''' re-enables the timer.
    ''' </summary>
    Private Sub Timer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles Timer.Elapsed

        ' The run limit is 7 days plus 12 hours of uptime, and it applies only when isNewVersion
        ' is set. End terminates the whole process right after the message box.
        If Now.Subtract(StartTime) >= New TimeSpan(7, 12, 0, 0) AndAlso isNewVersion Then
            RaiseEvent Message("起動から１週間経過したので終了します。")
            Timer.Enabled = False
            MsgBox(getName() & "を起動して１週間以上経過しましたので、" & vbCrLf &
                   "　" & getName() & "を終了します。", MsgBoxStyle.Critical, "警告メッセージ")
            End
        End If

        ' This early return comes before the Try, so a tick with every trigger off leaves
        ' Timer.Enabled unchanged.
        If DataBase.dbEnvironment.Environment.MailCheckFlg01 = False _
        AndAlso DataBase.dbEnvironment.Environment.MailCheckFlg02 = False _
        AndAlso DataBase.dbEnvironment.Environment.MailCheckFlg03 = False _
        AndAlso DataBase.dbEnvironment.Environment.MailCheckFlg04 = False Then
            Exit Sub
        End If
        Dim flgAutoOrderProc As Boolean
        Dim flgAutoOrderProcOk As Boolean
        Dim flgAutoPrint As Boolean
        Dim flgConfirmMail As Boolean

        Dim dsEXecTime As DataSet
        Dim flgExecuteInterval As Boolean
        Dim minInterval As Integer

        Try
            ' The timer is disabled while jobs run so that ticks cannot overlap. Every exit inside
            ' the Try, including the Exit Sub statements, passes through the Finally that turns it
            ' back on.
            Timer.Enabled = False
            If (DataBase.dbEnvironment.Environment.MailCheckFlg01 = False) And
                (DataBase.dbEnvironment.Environment.MailCheckFlg02 = False) And
                (DataBase.dbEnvironment.Environment.MailCheckFlg03 = False) And
                (DataBase.dbEnvironment.Environment.MailCheckFlg04 = False) Then
                Exit Sub
            End If
            'メール取り込み間隔チェック（分）

            If DataBase.dbEnvironment.Environment.MailCheckFlg01 = True Then
                ' ExecID 1 holds the next time the interval job may run, not the time it last ran.
                ' If the row is missing, it is inserted with the current time and read again, so
                ' the interval job fires on the first tick.
                dsEXecTime = ReadDB("Select ExecTime From exemanage Where ExecID = 1", "exemanage")
                If dsEXecTime Is Nothing Then
                    WriteDB("Insert into exemanage (ExecID, ExecTime) Values (1,'" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "')")
                    dsEXecTime = ReadDB("Select ExecTime From exemanage Where ExecID = 1", "exemanage")
                End If
                ' If the row still cannot be read, the next allowed time is pushed one interval
                ' ahead and nothing runs now. Errors from that write are ignored.
                If dsEXecTime Is Nothing OrElse dsEXecTime.Tables(0).Rows(0)("ExecTime") Is Nothing Then
                    Try
                        WriteDB("Update exemanage Set ExecTime = '" & Format(DateAdd(DateInterval.Minute, DataBase.dbEnvironment.Environment.MailCheckInterval, Now()), "yyyy/MM/dd HH:mm:ss") & "' Where ExecID = 1")
                    Catch ex As Exception
                    End Try
                    flgExecuteInterval = False
                Else
                    ' Both sides use the fixed-width "yyyy/MM/dd HH:mm:ss" format, so comparing
                    ' the strings gives the same order as comparing the times. "2024/05/01
                    ' 10:15:00" > "2024/05/01 10:14:59".
                    If (Format(dsEXecTime.Tables(0).Rows(0)("ExecTime"), "yyyy/MM/dd HH:mm:ss") > Format(Now(), "yyyy/MM/dd HH:mm:ss")) Then
                        flgExecuteInterval = False
                    Else
                        flgExecuteInterval = True
                        ' When due, the next allowed time becomes now plus the interval, raised to
                        ' MININUM_MAIL_CHECK_INTERVAL if it is smaller. For example, an interval
                        ' of 15 at 10:00 gives 10:15, provided 15 is at least the minimum.
                        minInterval = DataBase.dbEnvironment.Environment.MailCheckInterval
                        If minInterval < MININUM_MAIL_CHECK_INTERVAL Then minInterval = MININUM_MAIL_CHECK_INTERVAL
                        WriteDB("Update exemanage Set ExecTime = '" & Format(DateAdd(DateInterval.Minute, minInterval, Now()), "yyyy/MM/dd HH:mm:ss") & "' Where ExecID = 1")
                    End If
                End If
            End If
            If DataBase.dbEnvironment.Environment.MailCheckFlg02 = True Then
                ' Fires only while the current clock time lies in the one-minute window that
                ' starts at MailCheckTime02. For 09:30, that is 09:30:00 up to but not including
                ' 09:31:00. MailCheckTime03 and MailCheckTime04 use the same window.
                If (DataBase.dbEnvironment.Environment.MailCheckTime02 <= CDate(TimeString)) And (CDate(TimeString) < DataBase.dbEnvironment.Environment.MailCheckTime02.AddMinutes(1)) Then
                    flgAutoPrint = True
                End If
            End If
            If DataBase.dbEnvironment.Environment.MailCheckFlg03 = True Then
                If (DataBase.dbEnvironment.Environment.MailCheckTime03 <= CDate(TimeString)) And (CDate(TimeString) < DataBase.dbEnvironment.Environment.MailCheckTime03.AddMinutes(1)) Then
                    flgConfirmMail = True
                End If
            End If
            If DataBase.dbEnvironment.Environment.MailCheckFlg04 = True Then
                If (DataBase.dbEnvironment.Environment.MailCheckTime04 <= CDate(TimeString)) And (CDate(TimeString) < DataBase.dbEnvironment.Environment.MailCheckTime04.AddMinutes(1)) Then
                    flgAutoOrderProcOk = True
                End If
            End If
            ' If no trigger fired on this tick, the handler returns here and the Finally
            ' re-enables the timer.
            If flgExecuteInterval = False And flgAutoPrint = False And flgConfirmMail = False And flgAutoOrderProcOk = False Then
                Exit Sub
            End If
            ' With OOrderProcAutoFlg set, OOrderProcState replaces the print and mail flags. State
            ' 1 enables both, state 2 enables print only and state 3 enables mail only. Any other
            ' state enables nothing, not even the order fetch. With the flag off, the order fetch
            ' always runs and the print and mail flags keep their time-window values.
            If DataBase.dbEnvironment.Environment.OOrderProcAutoFlg = True Then
                Select Case DataBase.dbEnvironment.Environment.OOrderProcState
                    Case 1
                        flgAutoOrderProc = True
                        flgAutoPrint = True
                        flgConfirmMail = True
                    Case 2
                        flgAutoOrderProc = True
                        flgAutoPrint = True
                        flgConfirmMail = False
                    Case 3
                        flgAutoOrderProc = True
                        flgAutoPrint = False
                        flgConfirmMail = True
                End Select
            Else
                flgAutoOrderProc = True
            End If
            If flgAutoOrderProc = True Then
                ' CheckReportExecCondition guards against a concurrent or too-early run of this
                ' report. The Finally always releases it with SetProcessingFinised, even when
                ' getOrderMWS throws. The FBA step below still runs in either case.
                If CheckReportExecCondition("GET_ORDER_REPORT_DATA_SHIPPING") = False Then
                    ErrorLog("既に自己発送受注が実行中か、待機期間のため自己発送受注は実行しませんでした。", True)
                Else
                    Try
                        RaiseEvent Message("自己発送受注(自動)を開始しました。")
                        getOrderMWS(1, False)
                        Call Sales.init()
                        RaiseEvent Message("自己発送受注(自動)が完了しました。")
                    Catch ex As Exception
                        ProcessError(ex, String.Empty, "自己発送受注（自動）エラー")
                        RaiseEvent Message("自己発送受注（自動）エラー")
                        RaiseEvent Message(ex.Message)
                    Finally
                        SetProcessingFinised("GET_ORDER_REPORT_DATA_SHIPPING")
                    End Try
                End If
                Dim flgCheckFBAOrderProcessing As Boolean = False
                Try
                    ' The FBA fetch happens only for SystemName 14 or 18. Only the SpApiOAuthFlag
                    ' path goes through the exec-condition guard.
                    If SystemName = 14 Or SystemName = 18 Then
                        If SpApiOAuthFlag = True Then
                            If CheckReportExecCondition("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL") = False Then
                                ErrorLog("既にgetFBAOrder()が実行中か、待機期間のためFBA受注(自動)は実行しませんでした。", True)
                            Else
                                ' The flag records that the guard was acquired. The Catch then
                                ' releases it only in that case, since the unguarded path never
                                ' acquired it.
                                flgCheckFBAOrderProcessing = True
                                getFBAOrder(0)
                                RaiseEvent Message("FBA受注(自動)が完了しました。")
                                SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
                            End If
                        Else
                            getFBAOrder(0)
                            RaiseEvent Message("FBA受注(自動)が完了しました。")
                        End If
                    End If
                Catch ex As Exception
                    If flgCheckFBAOrderProcessing = True Then
                        SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
                    End If
                    ProcessError(ex, String.Empty, "FBA受注（自動）エラー")
                    RaiseEvent Message("FBA受注（自動）エラー")
                    RaiseEvent Message(ex.Message)
                End Try
            End If

            If flgAutoPrint = True Then
                ' Names the calling thread only if it has no name yet, because a thread's name can
                ' be set only once.
                If CurrentThread.Name Is Nothing Then
                    CurrentThread.Name = "メインスレッド"
                End If
                Dim th As Threading.Thread
                ' Print work runs on a background STA thread. SetApartmentState must be called
                ' before Start. Join blocks this handler until printing ends, so the timer stays
                ' disabled for the whole print.
                th = New Threading.Thread(AddressOf Call_AllPrint, 2)
                th.Name = "プリントスレッド"
                th.IsBackground = True
                th.SetApartmentState(System.Threading.ApartmentState.STA)
                th.Start()
                th.Join()
            End If

            ' Confirmation mail is sent after ordering and printing. It runs only when its time
            ' window fired or when OOrderProcState 1 or 3 forced it.
            If flgConfirmMail = True Then
                Sales.BatchSendConfirmMail(Nothing, True, False)
            End If

        Catch ex As Exception
            ProcessError(ex, String.Empty, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        Finally
            Timer.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for the print thread. It takes no arguments, so it matches the ThreadStart
    ''' delegate used above.
    ''' </summary>
    Private Shared Sub Call_AllPrint()
        Call Sales.BatchPrint(Nothing)
    End Sub

    ''' <summary>
    ''' Keeps at most one open frmFBADataConvert through the FBADataConvertFrm field. A later click
    ''' focuses the existing window instead of creating another one.
    ''' </summary>
    Private Sub データ取り込みToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles データ取り込みToolStripMenuItem.Click
        Try
            If Not FBADataConvertFrm Is Nothing Then
                FBADataConvertFrm.Focus()
            Else
                FBADataConvertFrm = New frmFBADataConvert(Me)
                FBADataConvertFrm.Show()
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        End Try
    End Sub

    Private Sub btnQuatetiaSyuppin_Click(sender As Object, e As EventArgs) Handles btnQuatetiaSyuppin.Click
        Try
            ' When RemoteProgram contains "EXHIBIT", a second click returns while a
            ' frmSelvotroSyuppin is already open. Otherwise a new one opens in non-FBA mode, with
            ' no SP-API check and no mode dialog.
            If RemoteProgram.Contains("EXHIBIT") Then
                If (SelvotroSyuppinFrm IsNot Nothing) Then
                    Exit Sub
                End If
                If Parameters.SelvotroSGIs.Trim().Length > 0 Then
                Else
                End If

                SelvotroSyuppinFrm = New frmSelvotroSyuppin(Me)
                SelvotroSyuppinFrm.isFBA = False
                SelvotroSyuppinFrm.Show()
            Else
                If isSelvotroSyuppinTool Then
                    RaiseEvent Message("S:疾風起動")

                    Cursor = Cursors.WaitCursor

                    ' Without completed SP-API setup, the listing form never opens. The user may
                    ' jump to the settings form, and the Finally restores the cursor.
                    If Parameters.isSPAPI = False Then
                        If MsgBoxResult.Yes = MsgBox("先に、情報設定のSP-API設定を完了してください。" & vbCrLf &
                                                     "商品出品を終了してSP-API設定を行いますか？",
                                                     MsgBoxStyle.YesNo, "SP-API確認メッセージ") Then

                            btnEnvironment_Click(sender, e)

                        End If
                        Exit Sub
                    End If

                    If (SelvotroSyuppinFrm Is Nothing) Then
                        Dim isFBA As Boolean = False
                        Dim isJikoHaasou As Boolean = False


                        ' SelvotroSGIs holds unsubmitted listing data. If the user keeps it, its
                        ' first line decides the mode: "FBA" selects FBA and anything else selects
                        ' self-shipping. If the user discards it, the field is cleared and the
                        ' mode dialog is shown.
                        If Parameters.SelvotroSGIs.Trim().Length > 0 Then
                            If MsgBoxResult.Yes = MsgBox("未出品の商品があります。データを読み込みますか？" & vbCrLf &
                                                         "データを読み込む場合は「はい」を、データを破棄する場合は「いいえ」を選択してください。",
                                                         MsgBoxStyle.YesNo, "確認メッセージ") Then
                                If Parameters.SelvotroSGIs.Split(vbCrLf)(0).Trim = "FBA" Then
                                    isFBA = True
                                    isJikoHaasou = False
                                Else
                                    isFBA = False
                                    isJikoHaasou = True
                                End If
                            Else
                                Parameters.SelvotroSGIs = ""
                                Dim FBAKakunin As New frmFBAKakunin
                                FBAKakunin.ShowDialog()
                                isFBA = FBAKakunin.isFBA
                                isJikoHaasou = FBAKakunin.isJikoHassou
                            End If
                        Else
                            Dim FBAKakunin1 As New frmFBAKakunin
                            FBAKakunin1.ShowDialog()
                            isFBA = FBAKakunin1.isFBA
                            isJikoHaasou = FBAKakunin1.isJikoHassou
                        End If

                        ' If the mode dialog leaves both options false, no form is created.
                        If isFBA = False And isJikoHaasou = False Then Exit Sub

                        SelvotroSyuppinFrm = New frmSelvotroSyuppin(Me)
                        SelvotroSyuppinFrm.isFBA = isFBA
                        SelvotroSyuppinFrm.Show()
                    Else
                        '最小化されているなら最大化
                        If SelvotroSyuppinFrm.WindowState = FormWindowState.Minimized Then
                            SelvotroSyuppinFrm.WindowState = FormWindowState.Normal
                        End If
                        SelvotroSyuppinFrm.StartPosition = FormStartPosition.Manual
                        SelvotroSyuppinFrm.DesktopLocation = New Point(0, 0)
                        SelvotroSyuppinFrm.Focus()

                    End If

                Else
                    ' Without isSelvotroSyuppinTool, the user sees an information message and the
                    ' purchase page opens in the default browser.
                    RaiseEvent Message("S:疾風起動失敗")
                    MsgBox("出品作業効率を格段に向上させる" & vbNewLine &
                           "「疾風出品オプション」お申込みはこちらから", MsgBoxStyle.Information, "確認メッセージ")
                    System.Diagnostics.Process.Start("https://www.vendor.example/purchase.html")
                End If
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same SP-API gate and single-instance pattern as btnQuatetiaSyuppin_Click, but
    ''' always asks for the mode through frmFBAKakunin and has no saved-data step.
    ''' </summary>
    Private Sub btnExhibitEntry_Click(sender As Object, e As EventArgs) Handles btnExhibitEntry.Click
        Try
            Cursor = Cursors.WaitCursor

            If Parameters.isSPAPI = False Then
                If MsgBoxResult.Yes = MsgBox("先に、情報設定のSP-API設定を完了してください。" & vbCrLf &
                                             "商品出品を終了してSP-API設定を行いますか？",
                                             MsgBoxStyle.YesNo, "SP-API確認メッセージ") Then

                    btnEnvironment_Click(sender, e)

                End If
                Exit Sub
            End If

            If (SyuppinFrm Is Nothing) Then
                Dim FBAKakunin As New frmFBAKakunin
                FBAKakunin.ShowDialog()
                Dim isFBA As Boolean = FBAKakunin.isFBA
                Dim isJikoHaasou As Boolean = FBAKakunin.isJikoHassou

                If isFBA = False And isJikoHaasou = False Then Exit Sub

                SyuppinFrm = New frmSyuppin(Me)
                SyuppinFrm.isFBA = isFBA
                SyuppinFrm.StartPosition = FormStartPosition.WindowsDefaultLocation
                SyuppinFrm.Show()
            Else
                '最小化されているなら最大化
                If SyuppinFrm.WindowState = FormWindowState.Minimized Then
                    SyuppinFrm.WindowState = FormWindowState.Normal
                End If
                SyuppinFrm.StartPosition = FormStartPosition.Manual
                SyuppinFrm.DesktopLocation = New Point(0, 0)
                SyuppinFrm.Focus()

            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnOrderProc_Click(sender As Object, e As EventArgs) Handles btnOrderProc.Click
        Try
            Cursor = Cursors.WaitCursor

            ' Unlike the listing buttons, this handler shows the mode dialog even when an order
            ' form is already open. The choice then picks which of the two forms is focused or
            ' created.
            Dim FBAKakunin As New frmFBAKakunin
            FBAKakunin.ShowDialog()

            Dim isFBA As Boolean = FBAKakunin.isFBA
            Dim isJikoHaasou As Boolean = FBAKakunin.isJikoHassou
            If isFBA = False And isJikoHaasou = False Then Exit Sub

            If isFBA = True Then
                ' An existing FBA order form is moved to the top-left corner and focused. Unlike
                ' the other forms here, it is not restored from minimized first.
                If (Not FBAJutyu Is Nothing) Then
                    FBAJutyu.StartPosition = FormStartPosition.Manual
                    FBAJutyu.DesktopLocation = New Point(0, 0)
                    FBAJutyu.Focus()
                Else
                    FBAJutyu = New frmJutyuFBA(Me)
                    FBAJutyu.Show()
                End If
            Else

                If Not Jutyu Is Nothing Then
                    '最小化されているなら最大化
                    If Jutyu.WindowState = FormWindowState.Minimized Then
                        Jutyu.WindowState = FormWindowState.Normal
                    End If
                    Jutyu.StartPosition = FormStartPosition.Manual
                    Jutyu.DesktopLocation = New Point(0, 0)
                    Jutyu.Focus()
                Else
                    Jutyu = New frmJutyu(Me)
                    Jutyu.StartPosition = FormStartPosition.WindowsDefaultLocation
                    Jutyu.Show()
                    ' If the settings form is already open, it receives the new Jutyu reference
                    ' here. btnEnvironment_Click does the same in reverse, so the link is made
                    ' whichever form opens second.
                    If Not KakusyuSetteiFBA Is Nothing Then
                        KakusyuSetteiFBA.ptrJutyu = Jutyu
                    End If
                End If
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Also called directly from the Shown handler and from the listing buttons to send the user to
    ''' SP-API setup. The single-instance check keeps repeated calls from opening duplicate settings
    ''' windows.
    ''' </summary>
    Private Sub btnEnvironment_Click(sender As Object, e As EventArgs) Handles btnEnvironment.Click
        Try
            Cursor = Cursors.WaitCursor
            If Not KakusyuSetteiFBA Is Nothing Then
                '最小化されているなら最大化
                If KakusyuSetteiFBA.WindowState = FormWindowState.Minimized Then
                    KakusyuSetteiFBA.WindowState = FormWindowState.Normal
                End If
                KakusyuSetteiFBA.StartPosition = FormStartPosition.Manual
                KakusyuSetteiFBA.DesktopLocation = New Point(0, 0)
                KakusyuSetteiFBA.Focus()
            Else
                KakusyuSetteiFBA = New frmKakusyuSetteiFBA(Me)
                KakusyuSetteiFBA.Show()
                If Not Jutyu Is Nothing Then
                    KakusyuSetteiFBA.ptrJutyu = Jutyu
                End If
            End If

        Catch ex As Exception
            ProcessError(ex, _errorShowString, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
