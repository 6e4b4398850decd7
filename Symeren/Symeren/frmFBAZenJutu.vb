' Runs a full FBA order fetch for a chosen number of past days on a BackgroundWorker so the form
' stays responsive. The start button disables its controls, optionally asks the main form whether
' the shipment report may run, and then starts the worker. DoWork reads the day count through
' Invoke, calls getFBAOrder and writes the outcome to the label. A one-second timer drives
' ReportProgress so the label blinks. Cancel and close set the shared isGetOrderFBACancel flag and
' request cancellation. RunWorkerCompleted releases the report, reinitialises the parent form and
' restores the buttons.
Namespace Symeren
Public Class frmFBAZenJutu
    ''' <summary>
    ''' These delegates let worker and timer threads call SetResult, GetDays and GetResult on the UI
    ''' thread through Me.Invoke.
    ''' </summary>
    Public Delegate Sub SetResultDeligate(txt As String)
    Public Delegate Function GetDaysDeligate() As Integer
    Public Delegate Function GetResultDeligate() As String
    Public Jutyu As frmJutyuFBA
    ''' <summary>
    ''' Replaced within each run: first a repeating one-second blink timer, then a one-shot timer
    ''' that clears the label. The cancel, close and error paths stop whichever one is current.
    ''' </summary>
    Private blinkTimer As System.Timers.Timer

#Region "フォームの初期設定"
    Public Sub New(_jutyuFBA As frmJutyuFBA)
        InitializeComponent()
        ' The parent form, used later for init, EnabledAll, Activate and, through MainFrm, the
        ' report run state.
        Jutyu = _jutyuFBA
    End Sub
#End Region

    '「受注開始」をクリックした時に実行
    Private Sub btnJutyu_Click(sender As Object, e As EventArgs) Handles btnJutyu.Click
        Try
            SetResult("受注処理中…")
            cmbDays.Enabled = False
            btnJutyu.Enabled = False
            btnCancel.Enabled = False
            btnJutyuCancel.Enabled = True

            ' The check is made only when SpApiOAuthFlag is set. If it fails, the controls return
            ' to their pre-click state and the worker is never started.
            If SpApiOAuthFlag = True And Jutyu.MainFrm.CheckReportExecCondition("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL") = False Then
                MsgBox("既にFBA受注が実行中か待機時間中です。しばらく時間を空けて再実行をお願いします。", vbInformation, "確認")
                SetResult("")
                cmbDays.Enabled = True
                btnJutyu.Enabled = True
                btnCancel.Enabled = True
                btnJutyuCancel.Enabled = False
                Exit Sub
            End If

            ' This returns at once. The controls stay disabled until RunWorkerCompleted
            ' re-enables them, also after a cancel.
            BackgroundWorker1.RunWorkerAsync()

        Catch ex As Exception
            MsgBox("FBA全受注エラー" & vbNewLine & ex.Message, vbExclamation, "FBA全受注エラー")
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    '閉じる
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    'キャンセル
    Private Sub btnJutyuCancel_Click(sender As Object, e As EventArgs) Handles btnJutyuCancel.Click
        Try
            ' CancelAsync only sets CancellationPending; DoWork checks it once getFBAOrder
            ' returns.
            If BackgroundWorker1.IsBusy Then
                BackgroundWorker1.CancelAsync()
                SetResult("FBA全注文取得をキャンセルしました。")
            End If

            '全ユーザのダウンロードキャンセルフラグをONに（getFBAOrderメソッド内ですぐ検知するため）
            isGetOrderFBACancel = True

            ' An idle worker will raise no RunWorkerCompleted, so the controls are re-enabled
            ' here. Otherwise that handler re-enables them.
            If Not BackgroundWorker1.IsBusy Then
                cmbDays.Enabled = True
                btnJutyu.Enabled = True
                btnCancel.Enabled = True
            End If
            btnJutyuCancel.Enabled = False

            If blinkTimer IsNot Nothing Then
                blinkTimer.Stop()
            End If

        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Function GetResult() As String
        Return LabelInfo.Text
    End Function

    ''' <summary>
    ''' 過去何日分の受注を行うか
    ''' </summary>
    Private Function GetDays() As Integer
        ' The items are the strings listed in the designer, such as "7", and the text shown in the
        ' box is converted to Integer on return.
        Return cmbDays.Text
    End Function

    Private Sub SetResult(txt As String)
        LabelInfo.Text = txt
    End Sub

    ''' <summary>
    ''' Raised on a timer thread every second; ReportProgress delivers the tick to ProgressChanged.
    ''' </summary>
    Private Sub blinkTimerEvent()
        BackgroundWorker1.ReportProgress(0, "")
    End Sub

    ''' <summary>
    ''' Fires once, 3 seconds after the result message, and clears the label. It uses Invoke because
    ''' it runs on a timer thread.
    ''' </summary>
    Private Sub blinkTimerEvent2()
        Me.Invoke(New SetResultDeligate(AddressOf SetResult), "")
    End Sub

#Region "バックグラウンドプロセス"
    ''' <summary>
    ''' バックグラウンド処理、ここでダウンロードを行う
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        '一定時間ごとに"受注処理中…"を点滅表示する
        blinkTimer = New System.Timers.Timer
        blinkTimer.Interval = 1000
        blinkTimer.AutoReset = True
        AddHandler blinkTimer.Elapsed, AddressOf Me.blinkTimerEvent
        blinkTimer.Enabled = True

        ' Invoke runs GetDays on the UI thread. The returned count drives the message below.
        Dim index As Integer = getFBAOrder(Me.Invoke(New GetDaysDeligate(AddressOf GetDays)))
        blinkTimer.Enabled = False

        ' On cancel the result message and the clearing timer are skipped, so the cancel text set
        ' by the button stays.
        If BackgroundWorker1.CancellationPending Then
            e.Cancel = True
            Return
        End If

        ' For example, index 5 gives "…5件受注しました。"; zero or a negative value gives the no-orders
        ' message.
        If 0 < index Then
            Me.Invoke(New SetResultDeligate(AddressOf SetResult), "FBA全注文取得完了　" & index & "件受注しました。")
        Else
            Me.Invoke(New SetResultDeligate(AddressOf SetResult), "FBA全注文取得完了　注文はありませんでした。")
        End If

        blinkTimer = New System.Timers.Timer
        blinkTimer.Interval = 3000
        blinkTimer.AutoReset = False
        AddHandler blinkTimer.Elapsed, AddressOf Me.blinkTimerEvent2
        blinkTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' バックグラウンド完了時に親フォームを更新する
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' After a cancel or a close getFBAOrder throws "キャンセルされました", which is no error to show.
        If e.Error IsNot Nothing AndAlso Not isGetOrderFBACancel Then
            ' On a real error the timer is stopped so a late tick cannot overwrite the cleared
            ' label.
            If blinkTimer IsNot Nothing Then
                blinkTimer.Stop()
            End If
            SetResult("")
            MsgBox("FBA全受注エラー" & vbNewLine & e.Error.Message, vbExclamation, "FBA全受注エラー")
            ErrorLog(e.Error.ToString, False)
        End If

        ' Runs after every outcome, including error and cancel.
        If SpApiOAuthFlag = True Then
            Jutyu.MainFrm.SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
        End If

        Jutyu.init()

        cmbDays.Enabled = True
        btnJutyu.Enabled = True
        btnCancel.Enabled = True
        btnJutyuCancel.Enabled = False
    End Sub

    ''' <summary>
    ''' 処理中の表示を切り替えて点滅させる
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Try
            ' An empty label is filled and a filled one is cleared, so successive ticks alternate.
            ' Any exception is discarded.
            If String.IsNullOrEmpty(Me.Invoke(New GetResultDeligate(AddressOf GetResult))) Then
                Me.Invoke(New SetResultDeligate(AddressOf SetResult), "受注処理中…")
            Else
                Me.Invoke(New SetResultDeligate(AddressOf SetResult), "")
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' キャンセルせずにXで終了した場合でも確実に処理を止める
    ''' </summary>
    Private Sub frmFBAZenJutu_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Only a still-running worker needs stopping; the report is released here as well.
        If BackgroundWorker1.IsBusy Then
            BackgroundWorker1.CancelAsync()
            isGetOrderFBACancel = True

            If blinkTimer IsNot Nothing Then
                blinkTimer.Stop()
            End If

            If SpApiOAuthFlag = True Then
                Jutyu.MainFrm.SetProcessingFinised("GET_AMAZON_FULFILLED_SHIPMENTS_DATA_GENERAL")
            End If
        End If

        ' The parent is re-enabled whether or not a run was active; a failure to activate it is
        ' ignored.
        Jutyu.EnabledAll()

        Try
            Jutyu.Activate()

        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
