' Handles the window events, buttons and timers of a price-change form whose grid lists goods
' rows. Load restores saved bounds and settings, builds the view through createDataSetLimit and
' ViewData, and reads the OptimizationTimesHT parameter row. Shown runs ReadRemoteCommand once and
' then enables RemoteTimer, which re-reads RemoteProgram on each tick and may call btnStart_Click
' or btnCansel_Click. SaitekikaTimer counts down to NextStartTime and then restarts the run. The
' handlers share isStart, strLimit, dtTbl, dtSet, RemoteProgram and Parameters, and closing is
' refused while isStart is True.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VBReport

Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exports the grid's table as tab-separated text. Each record writes 33 fields in the same
    ''' order as the 33 header names, and rows are written in the table's row order.
    ''' </summary>
    Private Sub btnEcell_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExcell.Click
        Me.Cursor = Cursors.WaitCursor
        ' Option Strict is Off, so the Table member of the grid's data source is resolved at run
        ' time. This runs before the Try, so the Catch below does not cover it.
        Dim dt As DataTable = DataGrid1.DataSource.table
        Dim filename As String = SaveFileName()
        Dim sw As StreamWriter = Nothing
        ' SaveFileName returns an empty string when the dialog is cancelled, so nothing is
        ' written.
        If filename = "" Then
            MessageBox.Show("ファイル名が入力されていません。処理を中止します。", "確認メッセージ", MessageBoxButtons.OK, _
                     MessageBoxIcon.Information)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Code page 932 is Shift_JIS, so the Japanese headers and titles survive in the file. The
        ' writer is opened inside the Try, so an error here is caught below.
        Try
            sw = New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding(932))
            'ヘッダー部分
            sw.Write("Title" & vbTab)
            sw.Write("Product-id" & vbTab)
            sw.Write("SKU" & vbTab)
            sw.Write("自ｺﾝﾃﾞｨｼｮﾝ" & vbTab)
            sw.Write("ランク" & vbTab)
            sw.Write("在庫数" & vbTab)
            sw.Write("出品数" & vbTab)
            sw.Write("上限価格" & vbTab)
            sw.Write("下限価格" & vbTab)
            sw.Write("価格最適化" & vbTab)
            sw.Write("改定前" & vbTab)
            sw.Write("Price" & vbTab)
            sw.Write("差" & vbTab)
            sw.Write("送料" & vbTab)
            sw.Write("長期保存" & vbTab)
            sw.Write("仕入価格" & vbTab)
            sw.Write("新品Cart" & vbTab)
            sw.Write("中古Cart" & vbTab)
            sw.Write("Add-Delete" & vbTab)
            sw.Write("Will-Ship-Internationally" & vbTab)
            sw.Write("Item-condition" & vbTab)
            sw.Write("Product-id-type" & vbTab)
            sw.Write("Item-note" & vbTab)
            sw.Write("他１コンディション" & vbTab)
            sw.Write("他１価格" & vbTab)
            sw.Write("他２コンディション" & vbTab)
            sw.Write("他２価格" & vbTab)
            sw.Write("他３コンディション" & vbTab)
            sw.Write("他３価格" & vbTab)
            sw.Write("他４コンディション" & vbTab)
            sw.Write("他４価格" & vbTab)
            sw.Write("他５コンディション" & vbTab)
            sw.WriteLine("他５価格")

            '中身
            For Each row As DataRow In dt.Rows
                ' Carriage returns and line feeds are stripped from the title and the note so that
                ' each record stays on one physical line.
                Dim title As String = Replace(row("title"), vbLf, "")
                title = Replace(title, vbCr, "")

                ' The goods column holds a Goods object, and its Comment becomes the Item-note
                ' field.
                Dim Itemnote As String = Replace(CType(row("goods"), Goods).Comment, vbLf, "")
                Itemnote = Replace(Itemnote, vbCr, "")
                sw.Write(title & vbTab)
                sw.Write(row("Product-id") & vbTab)
                sw.Write(row("SKU") & vbTab)
                sw.Write(row("condition") & vbTab)
                sw.Write(row("ranking") & vbTab)
                sw.Write(row("quantity") & vbTab)
                sw.Write(row("anyquantity") & vbTab)
                sw.Write(row("HighPrice") & vbTab)
                sw.Write(row("LowPrice") & vbTab)
                If IsDBNull(row("NotPriceChange")) = False Then
                    ' True writes "しない" and False writes "する".
                    sw.Write(IIf(row("NotPriceChange") = True, "しない", "する") & vbTab)
                Else
                    'DBがnullなら「もともと変更する」
                    sw.Write("する" & vbTab)
                End If
                sw.Write(row("beforePrice") & vbTab)
                sw.Write(row("afterPrice") & vbTab)
                sw.Write(row("diff") & vbTab)
                sw.Write(row("shippingPrice") & vbTab)
                sw.Write(row("Longterm") & vbTab)
                sw.Write(row("SiirePrice") & vbTab)
                sw.Write(row("NewCart") & vbTab)
                sw.Write(row("UsedCart") & vbTab)
                ' The Add-Delete column is always written empty.
                sw.Write("" & vbTab)
                sw.Write(CType(row("goods"), Goods).OverSeaShip & vbTab)
                sw.Write(CType(row("goods"), Goods).Condition & vbTab)
                sw.Write(CType(row("goods"), Goods).ProductIdType & vbTab)
                sw.Write(Itemnote & vbTab)
                sw.Write(row("cond1") & vbTab)
                sw.Write(row("price1") & vbTab)
                sw.Write(row("cond2") & vbTab)
                sw.Write(row("price2") & vbTab)
                sw.Write(row("cond3") & vbTab)
                sw.Write(row("price3") & vbTab)
                sw.Write(row("cond4") & vbTab)
                sw.Write(row("price4") & vbTab)
                sw.Write(row("cond5") & vbTab)
                ' WriteLine ends the record without a trailing tab, which matches the header line.
                sw.WriteLine(row("price5"))
            Next
            MessageBox.Show("ファイルエクスポート処理が完了しました。", "確認メッセージ", MessageBoxButtons.OK, _
                    MessageBoxIcon.Information)
        Catch exp As Exception
            MessageBox.Show(exp.ToString, "確認メッセージ", MessageBoxButtons.OK, _
                      MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
            ' The writer is closed whether or not the export failed. It is still Nothing if the
            ' constructor threw.
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Shows a save dialog that starts on the desktop and returns the chosen path, or an empty
    ''' string on cancel.
    ''' </summary>
    Private Function SaveFileName() As String
        Dim sfilDlg As New SaveFileDialog
        ' FilterIndex is 1-based, so the value 2 below selects "All files (*.*)".
        sfilDlg.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        ' ［ファイルの種類］に表示される選択肢を指定する
        sfilDlg.FilterIndex = 2
        ' [ダイアログを閉じる前に現在のディレクトリを復元する]をチェックする
        sfilDlg.RestoreDirectory = True
        sfilDlg.FileName = "価格最適化結果.xls"
        sfilDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
        ' [保存]ボタンがクリックされたとき、選択されたファイル名を返す
        If sfilDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveFileName = sfilDlg.FileName
        Else
            SaveFileName = ""
        End If
    End Function

    Private Sub frmPriceChg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A running optimization blocks closing. Otherwise the interval, the bounds and a stop
        ' status are saved before the form closes.
        If isStart Then
            MsgBox("価格最適化中です。価格最適化をキャンセルしてから終了してください。", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "確認メッセージ")
            e.Cancel = True
        Else
            Parameters.SaitekikaKankaku = numSaitekikaKankaku.Value
            ' The format is "X,Y,Width,Height", for example "100,50,800,600", which
            ' frmPriceChg_Load parses back.
            Dim strBounds As String = Bounds.X & "," & Bounds.Y & "," & Bounds.Width & "," & Bounds.Height
            '最小化していなければ
            If Me.WindowState <> FormWindowState.Minimized Then
                Parameters.PriceChangeBounds = strBounds.Trim
            End If
            PutRemotePCStatus("PC:Stop")
        End If
    End Sub

    Private Sub frmPriceChg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Needs at least four numeric parts. For example, "100,50,800,600" gives SetBounds(100,
        ' 50, 800, 600). An empty setting splits into a single element and leaves the designer
        ' bounds in place.
        Dim elems() As String = Parameters.PriceChangeBounds.Split(",")
        If elems.Length > 3 AndAlso IsNumeric(elems(0)) AndAlso _
           IsNumeric(elems(1)) AndAlso IsNumeric(elems(2)) AndAlso _
            IsNumeric(elems(3)) Then
            Me.SetBounds(CInt(elems(0)), CInt(elems(1)), CInt(elems(2)), CInt(elems(3)))
        End If

        ' Every action button starts disabled, and btnSymerenRegiste is also hidden.
        btnSymerenRegiste.Visible = False
        btnExcell.Enabled = False
        btnUpLoad.Enabled = False
        btnCansel.Enabled = False
        btnSymerenRegiste.Enabled = False
        btnAllDelite.Enabled = False
        ' A stored interval below SaitekikaKankakuMin is raised to the minimum, and the raised
        ' value is written back to Parameters.
        If Parameters.SaitekikaKankaku >= SaitekikaKankakuMin Then
            numSaitekikaKankaku.Value = Parameters.SaitekikaKankaku
        Else
            numSaitekikaKankaku.Value = SaitekikaKankakuMin
            Parameters.SaitekikaKankaku = SaitekikaKankakuMin
        End If
        numSaitekikaKankaku.Minimum = SaitekikaKankakuMin
        chkFbaUpdate.Checked = Parameters.SaitekikaFbaUpdateFlag

        SetFont()
        createDataSetLimit()
        ViewData()

        ' This copies a reference, so dtSetLimit and dtSet name the same DataSet that ViewData
        ' just filled.
        dtSetLimit = dtSet
        Me.Text = "価格最適化　－　在庫一覧　－"
        ' Creates a backup folder named after today's short date with its slashes removed, for
        ' example "yyyy/MM/dd" becomes "yyyyMMdd". The name depends on the current culture's date
        ' format.
        If Not Directory.Exists(SymerenFolder & "\BackUp\" & Now.ToShortDateString.Replace("/", "")) Then
            Directory.CreateDirectory(SymerenFolder & "\BackUp\" & Now.ToShortDateString.Replace("/", ""))
        End If

        'フォントサイズをファイルから読み込み
        If Parameters.DataGridFontSize = 1 Then
            rdoFontLarge.Checked = True
            rdoFontSmall.Checked = False
        Else
            rdoFontLarge.Checked = False
            rdoFontSmall.Checked = True
        End If

        ' Both flags must be set before CancelAsync or ReportProgress is used on this worker,
        ' because the worker otherwise raises InvalidOperationException.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.WorkerReportsProgress = True
#Region "オプション"
        Try
            ' With a booster level, the stored value is a comma list of "key:value" pairs. For
            ' example, "9:3,21:5" sets OptimizationTimesHT(9)=3 and OptimizationTimesHT(21)=5, and
            ' items without a colon are skipped. Without a booster level, the stored value is
            ' blanked.
            If Parameters.BoosterLevel > 0 Then
                Dim ds As DataSet = UtilSymeren.ReadDB("Select * From [Parameters] Where Key = 'OptimizationTimesHT'", "Parameters")
                Dim strOptimizationTimesHT As String
                If Not ds Is Nothing Then
                    ' Column 1 is read as the value. An empty result table or a non-numeric pair
                    ' throws, and the empty Catch then ends the block, keeping whatever pairs were
                    ' already added.
                    strOptimizationTimesHT = ds.Tables(0).Rows(0).Item(1)
                    OptimizationTimesHT.Clear()
                    If strOptimizationTimesHT <> "" Then
                        For Each strItem As String In strOptimizationTimesHT.Split(",")
                            If strItem.Contains(":") Then
                                OptimizationTimesHT(CInt(strItem.Split(":")(0))) = CInt(strItem.Split(":")(1))
                            End If
                        Next
                    End If
                Else
                    strOptimizationTimesHT = ""
                    ' If the read returns Nothing, an empty row is inserted so that later reads
                    ' and updates find the key.
                    UtilSymeren.WriteDB("Insert into [Parameters] ([Key], [Value]) Values ('OptimizationTimesHT','')")
                End If
            Else
                Dim ds As DataSet = UtilSymeren.ReadDB("Select * From [Parameters] Where Key = 'OptimizationTimesHT'", "Parameters")
                If Not ds Is Nothing Then
                    UtilSymeren.WriteDB("UPDATE [Parameters] SET [Value]='' WHERE [Key]='OptimizationTimesHT'")
                End If
            End If
        Catch ex As Exception

        End Try
#End Region
    End Sub

    Private Sub frmPriceChg_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs any pending remote command immediately instead of waiting for the first RemoteTimer
        ' tick.
        ReadRemoteCommand(sender, e)
        RemoteTimer.Enabled = True
        ' For SoftVer.KCK, chkSuccessively is cleared and hidden.
        If SystemName = SoftVer.KCK Then 'for kck
            chkSuccessively.Checked = False
            chkSuccessively.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Splits RemoteProgram on ":" into tokens. For example, "PRICECHANGESTART:TIME,60:SKU,ABC"
    ''' yields time "60" and StartSKU "ABC". TIME and SKU tokens carry their value after a comma,
    ''' and such a token without a comma throws.
    ''' </summary>
    Private Sub ReadRemoteCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim hasCancel As Boolean = False
        Dim hasAutoShutDown As Boolean = False
        Dim time As String = ""
        Dim StartSKU As String = ""
        For Each strItem As String In RemoteProgram.Split(":")
            If strItem.Contains("PRICECHANGESTART") Then

            ElseIf strItem.Contains("PRICECHANGESTOP") Then
                hasCancel = True
            ElseIf strItem.Contains("PRICECHANGEAUTO") Then

            ElseIf strItem.Contains("PRICECHANGESHUTDOWN") Then
                hasAutoShutDown = True
            ElseIf strItem.Contains("TIME") Then
                time = strItem.Split(",")(1)
            ElseIf strItem.Contains("SKU") Then
                StartSKU = strItem.Split(",")(1)
            End If
        Next
        ' A STOP token or text without PRICECHANGE changes nothing here. A running job is
        ' cancelled only in RemoteTimer_Elapsed, when RemoteProgram is exactly "CANCEL".
        If hasCancel = False Then
            If RemoteProgram.Contains("PRICECHANGE") Then
                If StartSKU <> "" Then
                    ' The SKU filter replaces any existing strLimit and doubles single quotes
                    ' before ViewData rebuilds the grid.
                    strLimit = ""
                    strLimit &= " and goods.SKU LIKE '%" & StartSKU.Replace("'", "''") & "%'"
                    ViewData()
                End If
                ' Checking auto-upload fires chbAutoUpload_CheckedChanged, which unchecks auto
                ' shutdown. Shutdown must therefore be set after this line. Its confirmation
                ' dialog is skipped because RemoteProgram contains PRICECHANGE.
                chkAutoUpload.Checked = True
                If hasAutoShutDown Then
                    chkAutoShutDown.Checked = True
                Else
                    chkAutoShutDown.Checked = False
                End If
                ' Any occurrence of AUTO, such as PRICECHANGEAUTO, turns on chkRenzokuSaitekika,
                ' and that enables the interval control.
                If RemoteProgram.Contains("AUTO") Then
                    chkRenzokuSaitekika.Checked = True
                End If
                If time <> "" Then
                    ' A non-numeric TIME value, or one outside the control's range, is ignored.
                    Dim timeValue As Decimal
                    If Decimal.TryParse(time, timeValue) AndAlso timeValue >= numSaitekikaKankaku.Minimum AndAlso timeValue <= numSaitekikaKankaku.Maximum Then
                        numSaitekikaKankaku.Value = timeValue
                    End If
                End If
                RemoteTimer.Enabled = True
                ' Only a start command is cleared. Other commands stay in RemoteProgram and are
                ' parsed again on every RemoteTimer tick.
                If RemoteProgram.Contains("PRICECHANGESTART") Then
                    RemoteProgram = ""
                End If
                ' The run is started only when it is neither running nor waiting on
                ' SaitekikaTimer, so repeated ticks do not start it twice.
                If isStart = False And SaitekikaTimer.Enabled = False Then
                    btnStart_Click(sender, e)
                End If
            End If
        End If
    End Sub

    Private Sub btnSymerenRegiste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSymerenRegiste.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The default button is No. Only ApplicationException is caught, so other exceptions
            ' leave the handler, with the cursor reset in Finally.
            If MessageBox.Show("これは、せど楽のデータベースにのみ登録するボタンです。" & vbCrLf & _
                               "Amazonへは反映されませんので、ご注意ください。" & vbCrLf & _
                               "登録する場合は「はい」を、そうでない場合は「いいえ」を押してください。", _
                               "確認メッセージ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = _
                               Windows.Forms.DialogResult.Yes Then
                UpLoad(Me, True, True, Nothing)
            End If
        Catch ex As ApplicationException
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Every change leaves auto shutdown unchecked. Turning auto-upload off also disables and
    ''' clears the options that depend on it.
    ''' </summary>
    Private Sub chbAutoUpload_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoUpload.CheckedChanged
        If chkAutoUpload.Checked Then
            chkAutoShutDown.Checked = False
            chkAutoShutDown.Enabled = True
            gpbRenzoku.Enabled = True
            chkSuccessively.Enabled = True
        Else
            chkAutoShutDown.Checked = False
            chkAutoShutDown.Enabled = False
            gpbRenzoku.Enabled = False
            chkRenzokuSaitekika.Checked = False
            chkSuccessively.Enabled = False
            chkSuccessively.Checked = False
        End If
    End Sub

    Private Sub chkAutoShutDown_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoShutDown.CheckedChanged
        ' The confirmation appears only for changes not driven by a remote PRICECHANGE command.
        ' Cancelling unchecks the box, which raises this handler again with Checked False, so it
        ' does not loop.
        If chkAutoShutDown.Checked = True AndAlso RemoteProgram.Contains("PRICECHANGE") = False Then
            If MsgBox("自動アップロード完了後、自動でＰＣを終了します。" & vbCrLf & _
                   "せど楽以外のプログラムは全て終了させておいてください。", _
                   MsgBoxStyle.OkCancel, "確認メッセージ") = MsgBoxResult.Cancel Then
                chkAutoShutDown.Checked = False
            End If
        End If
    End Sub

    Private Sub chkRenzokuSaitekika_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRenzokuSaitekika.CheckedChanged
        If chkRenzokuSaitekika.Checked Then
            numSaitekikaKankaku.Enabled = True
        Else
            ' Unchecking also stops any pending wait on SaitekikaTimer and clears the status
            ' label.
            numSaitekikaKankaku.Enabled = False
            SaitekikaTimer.Enabled = False
            setCtrl("", lblProcess)
        End If
    End Sub

    ''' <summary>
    ''' Fires on each SaitekikaTimer tick. Once NextStartTime is reached, it stops the timer and
    ''' restarts the run. Otherwise, when isNewVersion is set and the uptime is 7 days 12 hours or
    ''' more, it ends the process. Otherwise it shows a countdown.
    ''' </summary>
    Private Sub Timer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles SaitekikaTimer.Elapsed
        Try
            If Now >= NextStartTime Then
                SaitekikaTimer.Enabled = False
                RaiseEvent Message("連続価格最適化の待機時間終了。連続価格最適化を再開します。")
                btnStart_Click(sender, e)
            ElseIf Now.Subtract(StartTime) >= New TimeSpan(7, 12, 0, 0) AndAlso isNewVersion Then
                RaiseEvent Message("起動から１週間経過したので終了します。")
                SaitekikaTimer.Enabled = False
                MsgBox(getName() & "を起動して１週間以上経過しましたので、" & vbCrLf & _
                       "　" & getName() & "を終了します。", MsgBoxStyle.Critical, "警告メッセージ")
                End
            Else
                Dim days As String = ""
                If Now.Subtract(StartTime).Days > 5 Then
                    days = "■起動から" & Now.Subtract(StartTime).Days & "日経過しました■ "
                End If
                ' One minute is added before subtracting. For example, NextStartTime 10:30 at
                ' 9:05:20 leaves 1:25:40, shown as "1時間25分後に価格最適化再開". Before.Hours ignores any
                ' whole days.
                Dim Before As TimeSpan = NextStartTime.AddMinutes(1).Subtract(Now)
                Dim msg As String = IIf(Before.Hours > 0, Before.Hours & "時間", "") & _
                                    Before.Minutes & "分後に価格最適化再開"
                If Now.Subtract(StartTime).Days > 5 Then
                    msg &= "■起動から" & Now.Subtract(StartTime).Days & "日経過"
                End If
                setCtrl(msg, lblProcess)
                ' Writes days & msg as the form text, so after five days the uptime notice appears
                ' twice there.
                setCtrl(days & msg, Me)
                ' The countdown is raised as a Message only while isSendOpeLog is False, and it is
                ' then set True so later ticks do not repeat it.
                If isSendOpeLog = False Then
                    RaiseEvent Message(msg)
                    isSendOpeLog = True
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub RemoteTimer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles RemoteTimer.Elapsed
        Try
            ReadRemoteCommand(sender, e)
            ' Cancellation needs RemoteProgram to equal "CANCEL" exactly while a run is active. It
            ' is then cleared so the next tick does not cancel again.
            If RemoteProgram = "CANCEL" And isStart Then
                btnCansel_Click(sender, e)
                RemoteProgram = ""
            End If
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnAllDelite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAllDelite.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Two confirmations guard the delete, first the general warning and then the count of
            ' checked rows.
            If MsgBoxResult.Cancel = MsgBox("削除チェックボックスにチェックを入れた（自己発送）商品を一括削除します。" & vbCrLf & _
                                            "「ＯＫ」ボタンを押すと、アマゾン、「せど楽」のデータベースから完全に削除されます。" & vbCrLf & _
                                            "キャンセルする場合は「キャンセル」ボタンを押してください。", _
                                            MsgBoxStyle.OkCancel, "確認メッセージ") Then
                Return
            End If
            Dim list As New List(Of Goods)
            Dim targetGoods As Goods
            For Each row As DataRow In dtTbl.Rows
                targetGoods = row("goods")
                ' Only rows whose Delite column is non-null and True are collected.
                If IsDBNull(row("Delite")) = False AndAlso row("Delite") Then
                    list.Add(targetGoods)
                End If
            Next
            If list.Count > 0 Then
                If MsgBoxResult.Cancel = MsgBox(list.Count & "件の商品を削除します", _
                                                MsgBoxStyle.OkCancel, "確認メッセージ") Then
                    Return
                End If
                ' The remote deletion file is uploaded and backed up before the local rows are
                ' deleted. An ApplicationException from the upload therefore leaves the local
                ' database untouched.
                UtilSymeren.Upload(Me, list, "DeliteAll.txt", True, False)
                UtilSymeren.FileBackup("DeliteAll.txt", "", False, "PriceChange_Log")
                For Each targetGoods In list
                    Symeren.DataBase.dbGoods.Delete(targetGoods)
                Next
                MessageBox.Show(list.Count & "件アマゾン、「せど楽」から削除しました。", _
                                "確認メッセージ", MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                RaiseEvent Message(list.Count & "件アマゾン、「せど楽」から削除しました。")

                'データグリッドをクリア
                If Not dtTbl Is Nothing Then
                    If Not dtTbl.Columns Is Nothing Then
                        setCtrl(Nothing, dtTbl.Columns)
                    End If
                    If Not dtTbl.Rows Is Nothing Then
                        setCtrl(Nothing, dtTbl.Rows)
                    End If
                    dtTbl = Nothing
                End If
                If Not dtSet Is Nothing Then
                    If Not dtSet.Tables Is Nothing Then
                        setCtrl(Nothing, dtSet.Tables)
                    End If
                    dtSet.Clear()
                End If
                setCtrl(Nothing, DataGrid1.TableStyles)
            Else
                MsgBox("削除する商品が一件もありません", MsgBoxStyle.OkOnly, "確認メッセージ")
            End If
        Catch ex As ApplicationException
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnNoLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNoLimit.Click
        ' Clears the filter and reloads every row. LimitBtnOff and LimitBtnOn bracket the reload.
        LimitBtnOff()
        strLimit = ""
        ViewData()
        LimitBtnOn()
    End Sub

    Private Sub btnLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLimit.Click
        LimitBtnOff()
        ' frmLimit is shown modally and disposed, and the grid is reloaded whether or not the
        ' dialog changed anything.
        LimitFrm = New frmLimit
        LimitFrm.ShowDialog(Me)
        LimitFrm.Dispose()
        ViewData()
        LimitBtnOn()
    End Sub

    Private Sub btnSetKaSaiJo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetKaSaiJo.Click
        LimitBtnOff()
        If MsgBoxResult.Ok = MsgBox("現在表示されている商品全てに対して、「価格最適化除外」が設定されます。よろしいですか？", MsgBoxStyle.OkCancel, "せど楽") Then
            ' strLimit is appended after "WHERE goods.SKU<>''", so it must begin with " and …", as
            ' the SKU filter in ReadRemoteCommand does. An empty filter is refused so that every
            ' product is never marked.
            If strLimit <> "" Then
                UtilSymeren.WriteDB("update goods set goods.NotPriceChange=1 WHERE goods.SKU<>'' " & strLimit)
                MsgBox("価格最適化除外を設定しました。", , "確認")
                ViewData()
            Else
                MsgBox("全ての商品には設定できません。絞り込んでから設定してください。", , "確認")
            End If
        End If
        LimitBtnOn()
    End Sub

End Class
End Namespace
