' Fetches a list of upload statuses from a remote API on a background worker, shows each
' tab-separated line as a list row, and loads a report for a selected finished row. The API used
' for both calls depends on SpApiOAuthFlag. Fetched lines are copied to
' MainFrm.latestUploadStatuses, and the main form can push them back by calling btnUpdate_Click
' with a Nothing sender. MainFrm.processingDic stops two fetches from running at once:
' btnUpdate_Click sets the entry to 1 and RunWorkerCompleted releases it. On close, the opener's
' reference to this form is set to Nothing.
Namespace Symeren
Public Class frmMWSUploadStatus

    'メインフォームのオブジェクト保持用　オーナーになる
    Private MainFrm As frmMain
    'フォーム起動元のオブジェクト(同一画面なのでメインフォームと同じです）
    Private QuatetiaFrm As frmSelvotroSyuppin

    ''' <summary>
    ''' Each element is one tab-separated line: field 1 is the ID or lot number and field 2 is the
    ''' status text. It is filled by DoWork or copied from MainFrm.latestUploadStatuses.
    ''' </summary>
    Private uploadStatuses As String()

    ''' <summary>
    ''' Used when opened from frmSelvotroSyuppin. MainFrm is taken from that form, and a non-null
    ''' QuatetiaFrm decides which reference FormClosed clears.
    ''' </summary>
    Public Sub New(ByRef _QuatetiaFrm As frmSelvotroSyuppin)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        ' 親フォームの設定
        QuatetiaFrm = _QuatetiaFrm
        MainFrm = _QuatetiaFrm.MainFrm

    End Sub

    Public Sub New(ByRef _MainFrm As frmMain)
        '直接メインフォームから開かれる場合のコンストラクタ

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        MainFrm = _MainFrm

    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' The cached copy is shown first, then execution falls through and still starts a fresh
        ' fetch below. ReDim (n) makes n+1 elements, so the last one is Nothing; VB compares
        ' Nothing as equal to "", so UpdateStatusList skips it.
        If sender Is Nothing Then   'frmMain.vb内で再取得されたデータはここに入る
            If MainFrm.latestUploadStatuses Is Nothing Then Exit Sub
            ReDim uploadStatuses(MainFrm.latestUploadStatuses.Length)
            Array.Copy(MainFrm.latestUploadStatuses, uploadStatuses, MainFrm.latestUploadStatuses.Length)
            UpdateStatusList()
        End If

        Dim uploadStatusCode As Integer = -1
        Dim isUploadStatusCode As Boolean = False
        ' A value above 0 means another run holds the flag. A missing entry or a value of 0 or
        ' less counts as free.
        If MainFrm.processingDic.TryGetValue(MainFrm.THREAD_CMD_UPLOADSTATUS, uploadStatusCode) Then
            If 0 < uploadStatusCode Then
                isUploadStatusCode = False
            Else
                isUploadStatusCode = True
            End If
        Else
            isUploadStatusCode = True
        End If

        If isUploadStatusCode Then
            ' TryAdd covers a missing key. TryUpdate swaps the observed value for 1 only if no one
            ' changed it in between, so a single caller wins. Example: the entry is 0, so TryAdd
            ' fails and TryUpdate(…, 1, 0) succeeds.
            isUploadStatusCode = MainFrm.processingDic.TryAdd(MainFrm.THREAD_CMD_UPLOADSTATUS, 1) _
                OrElse MainFrm.processingDic.TryUpdate(MainFrm.THREAD_CMD_UPLOADSTATUS, 1, uploadStatusCode)
        End If

        ' The flag taken above is released in RunWorkerCompleted.
        If isUploadStatusCode Then
            ' 処理実行中ではない、始めたのは自分です

            BackgroundWorker1.RunWorkerAsync()  'メインスレッドは解放される
        Else
            Label1.Text = "自動処理が実行中です。しばらくしてから再実行してください。"
        End If
    End Sub

    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReport.Click
        Dim CurCursor As Cursor = Cursor
        Try
            ' A row must be selected and have at least three columns, because column 2 holds the
            ' status.
            If lstStatus.SelectedItems.Count <= 0 _
                OrElse lstStatus.SelectedItems(0).SubItems.Count <= 2 Then
                Exit Sub
            End If
            Dim ActStatus As String = lstStatus.SelectedItems(0).SubItems(2).Text
            btnReport.Enabled = False
            Cursor = Cursors.WaitCursor
            ' A report is fetched only for final statuses, including the "成功" and "エラー" labels
            ' that UpdateStatusList substitutes. Column 1 supplies the lot number.
            If ActStatus = "終了" _
                Or ActStatus = "キャンセル" _
                Or ActStatus = "エラー" _
                Or ActStatus = "成功" Then
                Dim lotno As String = lstStatus.SelectedItems(0).SubItems(1).Text
                Dim uploadResult As String = Nothing
                If SpApiOAuthFlag Then
                    uploadResult = UtilAzure.ExcuteSpApiGetUploadResult(lotno)
                Else
                    uploadResult = UtilAzure.ExcuteGetUploadResultMwsApi(lotno)
                End If

                ' LF becomes CRLF so the text box breaks lines.
                txtReport.Text = uploadResult.Replace(vbLf, vbCrLf)
            Else
                txtReport.Text = "ステータスが処理中の間は処理レポートを確認できません。"
            End If
        Catch ex As Exception
            ' Throttling is recognised only by this exact message text.
            If ex.Message = "Request is throttled" Then
                MsgBox("短時間に何度も問い合わせた為、アマゾンが拒否しました。" + vbCrLf + _
                       "1分以上時間をあけて再度お試しください。")
            Else
                ErrorLog("btnReport_Click: " & ex.ToString, True)
                MsgBox(ex.ToString)
            End If
        Finally
            ' This also runs after the early Exit Sub, so the cursor and the button are always
            ' restored.
            Cursor = CurCursor
            btnReport.Enabled = True
        End Try
    End Sub

    ' On Shown: under Mono, Load comes before the window belongs to this thread, so the worker's Invoke would
    ' run on the worker itself and draw beside this thread.
    Private Sub frmMWSUploadStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The sender here is not Nothing, so the cached-copy branch is skipped and only a fetch
        ' starts.
        btnUpdate_Click(sender, e)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            QuitBGworker()     'バックグラウンドワーカー終了
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub frmMWSUploadStatus_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' フォームを閉じる時は親をnullに
        ' 親フォームの更新
        QuitBGworker()     'バックグラウンドワーカー終了
        ' Only the opener's reference is cleared: frmSelvotroSyuppin if one was given, otherwise
        ' frmMain.
        If QuatetiaFrm IsNot Nothing Then
            QuatetiaFrm.MWSUploadStatusFrm = Nothing
        Else
            MainFrm.MWSUploadStatusFrm = Nothing
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Label1.Text = ""

        ' RunWorkerCompleted fires however DoWork returns, including its early Exit Sub on a fetch
        ' error, so the flag is always released.
        MainFrm.SetProcessingFinised(MainFrm.THREAD_CMD_UPLOADSTATUS)
    End Sub

    Public Delegate Sub Label1Deligate(ByVal txt As String)
    Public Delegate Sub ListViewDeligate(ByVal uploadStatus As String)

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Application.DoEvents()
        Me.Invoke(New Label1Deligate(AddressOf SetLabel1Text), New String() {"データ取得中..."})
    End Sub

    Private Sub QuitBGworker()
        '処理実行中ならバックグランドワーカー終了
        If BackgroundWorker1.IsBusy Then
            ' CancelAsync only requests cancellation. The flag is released by RunWorkerCompleted
            ' when the worker ends.
            BackgroundWorker1.CancelAsync()
            Label1.Text = "アップロードステータス情報取得を停止しました。"
        Else
            Label1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Lines listed before the FristID entry go into preAdded. If FristID is empty it is seeded
    ''' from CheckID; if both are empty, preAdded stays empty.
    ''' </summary>
    Private Sub UpdateStatusList()
        If uploadStatuses Is Nothing Then
            lstStatus.Items.Clear()
            Exit Sub
        End If

        Dim preAdded As New List(Of String)
        If Parameters.FristID = "" Then
            Parameters.FristID = Parameters.CheckID
        End If

        If Not Parameters.FristID = "" Then
            For Each statusString As String In uploadStatuses
                If statusString = "" Then Continue For
                Dim status As String() = statusString.Split(vbTab)
                ' Each non-empty line must contain a tab, or status(1) throws.
                If status(1) = Parameters.FristID Then
                    Exit For
                End If

                preAdded.Add(status(1))
            Next
        End If

        ' This is called from the worker thread in DoWork and from the UI thread in
        ' btnUpdate_Click, so changes to the list go through Invoke.
        Me.Invoke(New MethodInvoker(AddressOf lstStatus.Items.Clear))

        For Each statusString As String In uploadStatuses
            If Not statusString = "" Then
                Dim status As String() = statusString.Split(vbTab)

                ' Example: the IDs are A, B, C, FristID is C, ErrorID is empty and
                ' ExcuteUploadFlag is set. Then preAdded holds {A, B}, and only C's "終了" becomes
                ' "成功".
                If Not Parameters.ErrorID = "" Then
                    ' InStr does a substring test. Any position above 0 converts to True.
                    If InStr(Parameters.ErrorID, status(1)) Then
                        ' Replace works on the whole line, so it changes that text in every field.
                        statusString = statusString.Replace("終了", "エラー")
                    ElseIf Not preAdded.Contains(status(1)) Then
                        '全納品完了時
                        statusString = statusString.Replace("終了", "成功")
                    End If
                Else
                    If Not Parameters.ExcuteUploadFlag = "" Then
                        '全納品完了時
                        If Not preAdded.Contains(status(1)) Then
                            statusString = statusString.Replace("終了", "成功")
                        End If
                    End If
                End If

                Try
                    ' An exception while adding a row is swallowed and the loop goes on with the
                    ' next line.
                    Me.Invoke(New ListViewDeligate(AddressOf ListViewText), New String() {statusString})
                Catch ex As Exception

                End Try

            End If
        Next
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            Me.Invoke(New Label1Deligate(AddressOf SetLabel1Text), New String() {"データ受信中..."})

            Try
                If SpApiOAuthFlag Then
                    ' Splitting on LF means a trailing LF leaves an empty last element, which
                    ' UpdateStatusList skips.
                    uploadStatuses = UtilAzure.ExcuteSpApiGetUploadStatuses().Split(vbLf)
                Else
                    uploadStatuses = UtilAzure.ExcuteGetUploadStatusesMwsApi().Split(vbLf)
                End If
            Catch ex As Exception
                ErrorLog("btnUpdate_Click()　例外を捕捉したため処理終了。　" & ex.Message, True)
                ' On failure uploadStatuses and the list keep their previous contents.
                Me.Invoke(New Label1Deligate(AddressOf SetLabel1Text), "処理中にエラーが発生しました。しばらく時間をおいて再度実行してください。")
                Exit Sub
            End Try

            If Not uploadStatuses Is Nothing Then
                'frmMain.vbに公開する
                MainFrm.latestUploadStatuses = New String(uploadStatuses.Length) {}
                Array.Copy(uploadStatuses, MainFrm.latestUploadStatuses, uploadStatuses.Length)
            End If
            UpdateStatusList()
        Catch ex As Exception
            ErrorLog(ex.ToString, True)
            '処理中の表示を消す
            Me.Invoke(New Label1Deligate(AddressOf SetLabel1Text), New String() {"データ受信に失敗しました。"})
        End Try
    End Sub

    Private Sub SetLabel1Text(ByVal txt As String)
        Label1.Text = txt
    End Sub

    Private Sub ListViewText(ByVal uploadStatus As String)
        ' Each tab field becomes a column. btnReport_Click reads column 1 as the lot number and
        ' column 2 as the status.
        lstStatus.Items.Add(New ListViewItem(uploadStatus.Split(vbTab)))
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '処理実行中ならバックグランドワーカー停止
        If BackgroundWorker1.IsBusy Then
            BackgroundWorker1.CancelAsync()
            Label1.Text = "アップロードステータス情報取得を停止しました。"
        End If
    End Sub
End Class
End Namespace
