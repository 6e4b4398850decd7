' Downloads two seller listing reports and the FBA inventory list, then brings the local goods
' table in line with them. btnExec_Click starts DataGet on a worker thread and pumps messages
' until DataGet's Finally sets Done; cancel requests arrive through cansel, and the wait loop
' answers them by aborting the thread. DataGet first reads the open-listings file into a
' SKU-to-product-ID map, which fills gaps while it parses the detail report into one entry per
' SKU. It then zeroes stale stock, writes each entry to the database and zeroes stocked goods the
' report no longer lists. Finally it runs the FBA update, which applies each inventory record
' through UpdateGoods, and all worker-side screen output goes through setCtrl.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Text
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports Symeren.DataBase
Imports System.Threading

Namespace Symeren
''' <summary>
''' Instance fields carry one run's flags between the UI thread, which waits in btnExec_Click, and
''' the worker thread running DataGet.
''' </summary>
Public Class frmFBADataConvert

#Region "Property"

#Region "Public"
    ' データ取り込み完了の通知
    Public Shared Event Message(msg As String)
    Public Shared objLock As New Object
    ''' <summary>
    ''' Set by the New(frmMain) constructor; FormClosing uses it to clear the main form's reference
    ''' to this window.
    ''' </summary>
    Public MainFrm As frmMain                       ' フォーム
    Public Shared SyosaiReportVer As String
#End Region
#Region "Private"
    ''' <summary>
    ''' Filled by DataGet with the stocked goods rows keyed by SKU, keeping the first row per SKU;
    ''' SKUs found in the report are removed, and whatever is left is zeroed at the end of the run.
    ''' </summary>
    Private AllGoods As Dictionary(Of String, Goods)
    ''' <summary>
    ''' Set by setSyosaiReport when converting a product ID to an ASIN throws; DataGet then appends
    ''' a notice to its completion message, and UpdateGoods clears it for each FBA record.
    ''' </summary>
    Private isNoDataGet As Boolean
    ''' <summary>
    ''' Set in DataGet's Finally, so it turns True after success, after an early Exit Sub inside the
    ''' Try and after an exception; the wait loop in btnExec_Click polls it.
    ''' </summary>
    Private Done As Boolean                         ' シート取り込み処理が終了したらTrue
    ''' <summary>
    ''' Set only on the last step of DataGet's successful path; btnExec_Click reports completion
    ''' only when both this and Done are True.
    ''' </summary>
    Private isCompleted As Boolean
    ''' <summary>
    ''' Aborted by btnExec_Click when a cancel is seen and again in its Finally.
    ''' </summary>
    Private t As Threading.Thread                   ' 処理を行うスレッド
    Private isStart As Boolean                      '＊データ取込処理中にTrueになる。
    ''' <summary>
    ''' Also set by DataGet when its input checks fail; the wait loop checks it after each pause,
    ''' clears it and aborts the worker.
    ''' </summary>
    Private cansel As Boolean                       '処理が中断された場合にTrueになる。‘
#End Region

#Region "DataAdapter"
    Public Shared myConnection As New OleDb.OleDbConnection            ' 共通 DataAdapter用
    Public Shared myAdapter As New OleDb.OleDbDataAdapter
    Public Shared myCmd As New OleDb.OleDbCommand
    ''' <summary>
    ''' Maps canonical report column names to their positions in the detail report; set_htSSR clears
    ''' and rebuilds it from each run's header line, using English keys even when the header is in
    ''' Japanese.
    ''' </summary>
    Public Shared htSSR As New Hashtable

#End Region
#Region "MarketPlace"

    Public Shared MarketplaceId As String = "A1VC38T7YXB528"
    Public Shared awsAccessKeyId As String = "YOUR_AWS_ACCESS_KEY_ID"
    Public Shared awsSecretAccessKey As String = "YOUR_AWS_SECRET_ACCESS_KEY"


#End Region

#End Region
#Region "Delegate"

    '   当画面の該当するコントロールに値を設定するデリゲート変数
    Delegate Sub setTextCallback(obj As Object, Ctrl As Object)


#End Region

#Region "New"
    ''' <summary>
    ''' Leaves MainFrm unset.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは，Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' Keeps the main form so FormClosing can clear the main form's reference to this window.
    ''' </summary>
    Public Sub New(_MainFrm As frmMain)

        ' この呼び出しは，Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MainFrm = _MainFrm
    End Sub

#End Region

    '終了ボタンクリックイベント
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' Goes through FormClosing, which refuses to close while a run is marked active.
        Me.Close()
    End Sub
    Private Sub frmFBADataConvert_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' isStart stays True from btnExec_Click until a cancel or the end of the run; refusing
        ' here keeps the form alive while the worker still calls Invoke on it.
        If isStart Then
            MsgBox("データ取り込み中です。データ取り込みをキャンセルしてから終了してください。", MsgBoxStyle.Critical, "確認メッセージ")
            e.Cancel = True
            Exit Sub
        End If
        ' Reached only when the close goes ahead.
        MainFrm.FBADataConvertFrm = Nothing
    End Sub

#Region "売上・在庫数更新"


    ''' <summary>
    ''' Applies one FBA inventory record to the goods rows sharing its SKU. The rows are split into
    ''' a stocked one (Quantity &gt; 0) and an unstocked one; if several fall into the same group,
    ''' the last one in the list wins. With supply in stock, a SKU without rows gets a new row, and
    ''' a stocked row is updated. Otherwise an unstocked row with a sales price is cloned into a new
    ''' row, and one without a price is reused. With no supply, existing rows are refreshed and
    ''' nothing is inserted.
    ''' </summary>
    Private Sub UpdateGoods(member As FBAInventorySupply)
        isNoDataGet = False
        Dim zaikosuForNotExhibit As Goods = Nothing
        Dim zaikosuForExhibit As Goods = Nothing
        Dim dbGoodsDic As List(Of Goods) = dbGoods.getGoodsListBySKU(member.SellerSKU)

        ' Inside this loop the loop variable dbGoods hides the dbGoods used for lookups and
        ' updates; after Next the name refers to that member again.
        For Each dbGoods As Goods In dbGoodsDic
            If dbGoods.Quantity > 0 Then
                zaikosuForExhibit = dbGoods
            Else
                zaikosuForNotExhibit = dbGoods
            End If
        Next

        ' InStockSupplyQuantity alone decides between the insert-or-update branch and the
        ' refresh-only branch.
        If member.InStockSupplyQuantity > 0 Then
            If dbGoodsDic.Count = 0 Then
                Dim itemData As New Goods
                member.SetFBADataByWMW(itemData, True)
                itemData.addDB()
            Else
                If Not zaikosuForExhibit Is Nothing Then
                    member.SetFBADataByWMW(zaikosuForExhibit, True)
                    dbGoods.UpdateGoods(zaikosuForExhibit)
                Else
                    If Not zaikosuForNotExhibit Is Nothing Then
                        ' An unstocked row with a positive SalesPrice is left as it is; a clone of
                        ' it receives the FBA data and is inserted as a separate row.
                        If zaikosuForNotExhibit.SalesPrice > 0 Then
                            Dim newGoods As Goods = zaikosuForNotExhibit.clone(False)
                            member.SetFBADataByWMW(newGoods, True)
                            newGoods.addDB()
                        Else
                            member.SetFBADataByWMW(zaikosuForNotExhibit, True)
                            dbGoods.UpdateGoods(zaikosuForNotExhibit)
                        End If
                    End If

                End If
            End If

        Else
            ' Without supply only rows that already exist are touched; an unknown SKU is ignored.
            If dbGoodsDic.Count > 0 Then
                If Not zaikosuForNotExhibit Is Nothing Then
                    member.SetFBADataByWMW(zaikosuForNotExhibit, True)
                    dbGoods.UpdateGoods(zaikosuForNotExhibit)
                End If
                If Not zaikosuForExhibit Is Nothing Then
                    ' A stocked row with an empty Media, such as one last written from a
                    ' DEFAULT-channel report line (see setSyosaiReport), is saved without the FBA
                    ' data; other stocked rows receive it first.
                    If zaikosuForExhibit.Media = "" Then
                        dbGoods.UpdateGoods(zaikosuForExhibit)
                    Else
                        member.SetFBADataByWMW(zaikosuForExhibit, True)
                        dbGoods.UpdateGoods(zaikosuForExhibit)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Also called directly by DataGet on the worker thread, with Nothing arguments. Errors are
    ''' logged and shown here rather than passed on, so a failing FBA step does not stop DataGet. A
    ''' ThreadAbortException caught here is still re-raised by the runtime after the Catch block.
    ''' </summary>
    Private Sub btnFBADataUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnFBADataUpdate.Click
        Try

            UpdateFBAData()
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Fetches FBA inventory from 540 days back, over SP-API or MWS as SpApiOAuthFlag selects, and
    ''' applies each record through UpdateGoods. It then stores startCalcTime in both parameters.
    ''' Because that time is taken before the download, any change made while the run is in progress
    ''' is later than the stored value.
    ''' </summary>
    Private Sub UpdateFBAData()

        Dim startCalcTime = Now
        Me.Invoke(New MethodInvoker(Sub() lblInfo.Text = ""))
        ' Each log message is placed in front of the current txtResult text, so the newest entry
        ' is on top; SetText adds a timestamp because the target is txtResult.
        setCtrl("ＦＢＡ出品データ　ダウンロードを開始しました。" & vbCrLf & txtResult.Text, txtResult)
        ErrorLog("ＦＢＡ出品データ　ダウンロードを開始しました。", True)
        Application.DoEvents()

        'すでに出荷されたデータは見つからないので540日前からにする--------------------------------------------------

        Dim updateTime As Date = Now.AddDays(-540)
        Dim fbaInVentoryList As List(Of FBAInventorySupply)
        If SpApiOAuthFlag Then
            fbaInVentoryList = UtilAzure.ExcuteGetFBAInventoryListSPApi(updateTime)
        Else
            fbaInVentoryList = UtilAzure.ExcuteGetFBAInventoryListMwsApi(updateTime)
        End If
        ' The log line is tagged "[SP-API] " only when the SP-API path fetched the list.
        ErrorLog(CStr(IIf(SpApiOAuthFlag, "[SP-API] ", "")) & "UpdateFBAData() fbaInVentoryList.Count:" & fbaInVentoryList.Count.ToString, True)

        setCtrl("ＦＢＡ出品データ　ダウンロードが完了しました。 " & fbaInVentoryList.Count & "件" _
            & vbCrLf & txtResult.Text, txtResult)

        setCtrl("ＦＢＡ出品データ　取り込みを開始しました。 " _
            & vbCrLf & txtResult.Text, txtResult)
        Application.DoEvents()

        Dim startTime As Date = Now


        Dim i As Integer

        For Each member As FBAInventorySupply In fbaInVentoryList
            UpdateGoods(member)
            ' DisplayStatus receives i before the increment, so the first call sees 0 and shows
            ' the count without a time estimate.
            DisplayStatus(startTime, i, fbaInVentoryList.Count)
            i += 1
        Next

        setCtrl("完了", txtStatus)
        setCtrl("", txtTime)
        ' After the loop, i equals the list count, so the processed figure always matches the
        ' total.
        setCtrl("ＦＢＡ出品データ　取り込みが完了しました。　処理件数(" & i & "/" & fbaInVentoryList.Count & ")" & vbCrLf & txtResult.Text, txtResult)

        '次回のＦＢＡデータ更新の為の時間セット
        Parameters.FBA_MWSUpdateTimeDataTorikomi = startCalcTime
        Parameters.FBA_MWSUpdateTimePriceChange = startCalcTime

    End Sub
    ''' <summary>
    ''' Acts only on every 100th item (i = 0, 100, 200, ...). Seconds per item are measured so far
    ''' and multiplied by the items left. For example, 120 s elapsed at i = 200 of 1000 gives 0.6 s
    ''' per item and 800 × 0.6 / 60 = 8 minutes. The integer conversions round, so an estimate under
    ''' half a minute becomes 0 and is shown as "under one minute".
    ''' </summary>
    Private Sub DisplayStatus(startTime As Date, i As Integer, listCount As Integer)
        If (i Mod 100) <> 0 Then
            Return
        End If
        Application.DoEvents()
        setCtrl("データ取り込み中　" & i & "/" & listCount, txtStatus)
        If i <= 0 Then
            Return
        End If

        Dim elapsedTime As TimeSpan = Now.Subtract(startTime)

        ' CInt of the text rounds the elapsed seconds to a whole number before the division.
        Dim elapsedSecondForOneItem As Double = CInt(elapsedTime.TotalSeconds.ToString) / i
        Dim RemainingLabourTimeMinuite As Integer = ((listCount - i) * elapsedSecondForOneItem / 60)
        If RemainingLabourTimeMinuite = 0 Then

            setCtrl("データ読み込み　残り作業時間　：　約 1分未満", txtTime)
        Else
            setCtrl("データ読み込み　残り作業時間　：　約 " & RemainingLabourTimeMinuite & "分", txtTime)
        End If


    End Sub
#End Region

#Region "シート単位の読み込み処理"

    Private Sub DataGet()
        ' Rejects clock settings whose short time contains 午 (an AM/PM marker) or whose short date
        ' contains "(" (a weekday). This check runs before the Try, so its Finally does not run
        ' and Done stays False; the wait loop ends only because cansel is set.
        If Now.ToShortTimeString.Contains("午") OrElse Now.ToShortDateString.Contains("(") Then
            MsgBox("日付の表示が不適切です。右下の時計が、" & vbCrLf & "16:59" & vbCrLf & "2013/06/01" & vbCrLf & "などと　表示されるように設定してください。" & vbCrLf & vbCrLf & "午前、午後、曜日が表示されていると正常動作しません")
            cansel = True
            isStart = False
            Exit Sub
        End If
        Dim i As Integer
        Dim j As Integer
        Dim errStr As String
        Dim streamShuppin As StreamReader = Nothing
        Dim reader As StreamReader = Nothing
        Try


            Dim fname As String = My.Application.Info.DirectoryPath & "\Report\syosai.txt"
            Dim shuppinname As String = My.Application.Info.DirectoryPath & "\Report\shuppin.txt"
            Dim horyuname As String = My.Application.Info.DirectoryPath & "\Report\horyu.txt"
            Dim AllDelete As Boolean = True
            ' Manual mode reuses report files already in the Report folder, so both must exist;
            ' AllDelete = False then skips deleting and downloading them.
            If chkNoDownload.Checked Then
                If Not My.Computer.FileSystem.FileExists(fname) Then
                    MsgBox("出品詳細レポート「syosai.txt」を用意してください。", MsgBoxStyle.Critical, "データ取り込み")
                    cansel = True
                    isStart = False
                    Exit Sub
                End If
                If Not My.Computer.FileSystem.FileExists(shuppinname) Then
                    MsgBox("出品レポート「shuppin.txt」を用意してください。", MsgBoxStyle.Critical, "データ取り込み")
                    cansel = True
                    isStart = False
                    Exit Sub
                End If

                AllDelete = False
            End If

            If AllDelete Then

                Try
                    'フォルダーが存在しなければ作成する。
                    If Not My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\Report") Then
                        My.Computer.FileSystem.CreateDirectory(My.Application.Info.DirectoryPath & "\Report")
                    End If

                    ' The folder was created just above. Errors whose text says part of the path
                    ' was not found are ignored below; any other failure, such as a file held open
                    ' by another program, ends the run.
                    System.IO.File.Delete(fname)
                    System.IO.File.Delete(shuppinname)

                Catch ex As Exception
                    If ex.ToString.Contains("一部が見つかりませんでした。") = False Then
                        MsgBox("古いレポートの削除ができませんでした。" + vbCr + "エクセルなどでファイルを開いている場合は閉じて" +
                                    vbCr + "再度やり直してください。")
                        cansel = True
                        isStart = False
                        Exit Sub
                    End If
                End Try

                ' errStr is passed ByRef, and GetReport fills it with a user message on failure.
                ' GetReport also deletes the file when it fails, so the FileExists test below is
                ' how failure is detected.
                errStr = ""
                Application.DoEvents()
                GetReport(fname, "出品詳細レポート", "_GET_MERCHANT_LISTINGS_DATA_", errStr)

                If Not My.Computer.FileSystem.FileExists(fname) Then
                    If errStr <> "" Then
                        MsgBox(errStr, MsgBoxStyle.Critical, "データ取り込み")
                    Else
                        MsgBox("レポートをダウンロード出来ませんでした。MWS登録設定や、セラーセントラルで出品している事をご確認ください。", MsgBoxStyle.Critical, "データ取り込み")
                    End If
                    cansel = True
                    isStart = False
                    Exit Sub
                End If

                ' The outcome of this second download is not checked here. If shuppin.txt is
                ' absent, opening it below throws, and the outer Catch reports the error.
                GetReport(shuppinname, "出品レポート", "_GET_FLAT_FILE_OPEN_LISTINGS_DATA_", errStr)

            End If

            ' Shift-JIS text with the header line skipped. Column 0 (a SKU) maps to column 1,
            ' which is later used as a product ID; the first occurrence of a SKU is kept, and
            ' later ones are only logged.
            streamShuppin = New StreamReader(shuppinname, System.Text.Encoding.GetEncoding("shift-jis"))
            Dim shuppinDic As New Dictionary(Of String, String)
            Dim shuppinStr As String = streamShuppin.ReadLine
            Do
                shuppinStr = streamShuppin.ReadLine
                If shuppinStr Is Nothing Then Exit Do
                Dim shuppinAry() As String = shuppinStr.Split(ControlChars.Tab)
                If Not shuppinDic.ContainsKey(shuppinAry(0)) Then
                    shuppinDic.Add(shuppinAry(0), shuppinAry(1))
                Else
                    ErrorLog("出品レポートにSKUの重複がありました。：" & shuppinAry(0).ToString.Trim & "[" & shuppinAry(1).ToString.Trim & "]", False)
                End If
            Loop
            streamShuppin.Close()


            setCtrl("出品詳細レポート　取り込みを開始します。" _
            & vbCrLf _
            & vbCrLf _
            & txtResult.Text, txtResult)


            reader = New StreamReader(My.Application.Info.DirectoryPath & "\Report\syosai.txt", System.Text.Encoding.GetEncoding("shift-jis"))

            Dim strLine As String
            strLine = reader.ReadLine
            ' Exit Sub still runs the Finally below. Done becomes True, but the caller reports
            ' completion only when isCompleted is set.
            If strLine Is Nothing Then
                MsgBox("レポートがありませんでした。セラーセントラルで出品している事をご確認ください。", MsgBoxStyle.Critical, "データ取り込み")
                ErrorLog("syosai.txtがないため、ExitSub", True)
                Exit Sub
            End If
            ' Column positions come from this header line before any data line is read; the header
            ' may use English or Japanese column names.
            set_htSSR(strLine.Trim)

            Dim dicSKU As New Dictionary(Of String, SyosaiReport)
            Dim dicDuplicateSKU As New List(Of String)
            Dim dicZenkakuSKU As New List(Of String)
            Dim dicNullSKU As New List(Of SyosaiReport)


            ' Exact repeats of a whole line are skipped. Contains scans the list, so the cost of
            ' this check grows with the number of lines read.
            Dim checkDupeList As New List(Of String)
            Dim DupeList As New List(Of String)
            ' Counts only lines that reach the end of the loop body; duplicate lines and lines
            ' with status 1 or 2 leave through Continue Do and are not counted.
            Dim syuriCnt As Integer
            Do
                strLine = reader.ReadLine() ' 一行読み込み
                If strLine Is Nothing Then Exit Do ' if EOF then End loop

                '同じ行は重複しているのでスキップさせる
                If checkDupeList IsNot Nothing Then
                    If checkDupeList.Contains(strLine) Then

                        Continue Do
                    End If
                End If
                checkDupeList.Add(strLine)

                If strLine.Trim <> "" Then ' 空白行を省略
                    Dim ary() As String = strLine.Split(ControlChars.Tab)
                    ' Lines with 12 or fewer tab-separated fields are ignored entirely, including
                    ' for ship-group collection.
                    If ary.Length > 12 Then
                        Dim nsr As New SyosaiReport(ary)

                        ' Status 1 is reported in the log and skipped; status 2 is skipped
                        ' silently.
                        Select Case nsr.Status

                            Case 1
                                setCtrl("カタログ削除の疑いがあるので取り込みをパスします。 SKU:" & nsr.SKU &
                                            vbCrLf & vbCrLf & txtResult.Text, txtResult)
                                Continue Do

                            Case 2
                                Continue Do
                        End Select
                        'Key作成１：SKUの無い商品もとりあえず取得しておく→後で処理
                        ' ＳＫＵのない商品はアマゾン側から削除されているのでこれはあり得ないはず
                        '保留事項Repotには有るかSKUがない。
                        'SyohinIDTypeをセットしないとSKU無しかSKU有りかが成立しないので、場所を変更している。

                        If nsr.SyohinID.Length <> 10 _
                        AndAlso shuppinDic.ContainsKey(ary(2)) Then
                            ' When the report's product ID is not 10 characters long and the
                            ' open-listings map has this line's column 2, the mapped ID replaces
                            ' it. Its type is set to 1, which setSyosaiReport handles as an ASIN.
                            nsr.SyohinID = shuppinDic.Item(ary(2))
                            nsr.SyohinIDType = 1
                        End If

                        ' DEFAULT-channel lines are kept only with a numeric quantity above zero;
                        ' a line with zero or text quantity is dropped here.
                        If nsr.FullfilmentChannel.Trim = "DEFAULT" _
                            AndAlso IsNumeric(nsr.Suryo) _
                            AndAlso CDbl(nsr.Suryo) > 0 Then
                            i += 1
                            ' Empty-SKU lines are collected for the report below; the first one is
                            ' still stored in dicSKU under the key "".
                            If nsr.SKU = "" Then
                                dicNullSKU.Add(nsr)
                            End If
                            ' For a repeated SKU whose listed fields all match, the higher price
                            ' wins; for example, 1200 replaces a stored 1000. If any field
                            ' differs, the SKU goes to the duplicate list, which stops the
                            ' application further down.
                            If Not dicSKU.ContainsKey(nsr.SKU) Then
                                dicSKU.Add(nsr.SKU, nsr)
                            ElseIf dicSKU(nsr.SKU).Comment = nsr.Comment _
                                AndAlso dicSKU(nsr.SKU).Condition = nsr.Condition _
                                AndAlso dicSKU(nsr.SKU).ExpeditedShipping = nsr.ExpeditedShipping _
                                AndAlso dicSKU(nsr.SKU).FullfilmentChannel = nsr.FullfilmentChannel _
                                AndAlso dicSKU(nsr.SKU).KokugaiHassou = nsr.KokugaiHassou _
                                AndAlso dicSKU(nsr.SKU).SiyousinaiSiharaiHouhou = nsr.SiyousinaiSiharaiHouhou _
                                AndAlso dicSKU(nsr.SKU).Suryo = nsr.Suryo _
                                AndAlso dicSKU(nsr.SKU).SyohinID = nsr.SyohinID _
                                AndAlso dicSKU(nsr.SKU).SyohinMei = nsr.SyohinMei _
                                AndAlso dicSKU(nsr.SKU).Syuppinbi = nsr.Syuppinbi _
                                AndAlso dicSKU(nsr.SKU).SyuppinId = nsr.SyuppinId _
                                AndAlso dicSKU(nsr.SKU).ZaikoSu = nsr.ZaikoSu Then

                                If dicSKU(nsr.SKU).Kakaku < nsr.Kakaku Then
                                    dicSKU(nsr.SKU) = nsr
                                End If

                            Else
                                dicDuplicateSKU.Add(nsr.SKU)
                            End If


                            If IsZenkaku(nsr.SKU) Then
                                dicZenkakuSKU.Add(nsr.SKU)
                            End If
                        ElseIf nsr.FullfilmentChannel.Trim = "AMAZON_JP" Then

                            ' 在庫数０のアマゾン在庫を取得
                            'データなし商品で出品詳細レポートにも倉庫にもないけどASINがある場合
                            If nsr.SKU = "" Then
                                ' FBA lines are kept whatever their quantity, and any repeat of
                                ' their SKU counts as a duplicate, without comparing fields.
                                dicNullSKU.Add(nsr)
                            End If
                            If Not dicSKU.ContainsKey(nsr.SKU) Then
                                dicSKU.Add(nsr.SKU, nsr)
                            Else
                                dicDuplicateSKU.Add(nsr.SKU)
                            End If
                            If IsZenkaku(nsr.SKU) Then
                                dicZenkakuSKU.Add(nsr.SKU)
                            End If
                        End If

                        ' Ship groups are gathered trimmed and without repeats from every parsed
                        ' line, including DEFAULT lines that were dropped for zero quantity.
                        If nsr.ShipGroup.Trim <> "" Then
                            If DupeList.IndexOf(nsr.ShipGroup.Trim) < 0 Then
                                DupeList.Add(nsr.ShipGroup.Trim)
                            End If
                        End If
                    End If
                End If
                syuriCnt += 1
                ' Progress is shown every 1000 counted lines.
                If syuriCnt Mod 1000 = 0 Then
                    setCtrl("データ読み込み　：　" & syuriCnt & "件", txtStatus)
                    Application.DoEvents()
                End If
            Loop
            reader.Close()

            Dim sbSKUNull As String = ""
            If dicNullSKU.Count > 0 Then
                For Each nsr As SyosaiReport In dicNullSKU
                    ' Each output line holds the product name and product ID separated by a tab.
                    sbSKUNull = sbSKUNull & nsr.SyohinMei & ControlChars.Tab & nsr.SyohinID & vbCrLf
                Next
                MsgBox("ＳＫＵのない商品が存在します。ＳＫＵのない商品のリストを、デスクトップに「SKUなしリスト.txt」として書き出しますので、" + vbCrLf +
                        "このファイルを参考にして、ＳＫＵのない商品をアマゾンから削除してください。削除した商品は、ＳＫＵを付けてアマゾンから再出品してください。" + vbCrLf +
                        "その後、再びデータ取り込みを行ってください。")
                ' The End statement after the write stops the whole application at once, so
                ' nothing later in this run executes.
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop & "\SKUなしリスト.txt", sbSKUNull, False)
                End
            End If
            Dim sbDupeSKU As String = ""
            If dicDuplicateSKU.Count > 0 Then
                For Each strDupeSKU As String In dicDuplicateSKU
                    sbDupeSKU = sbDupeSKU & strDupeSKU & vbCrLf
                Next
                MsgBox("ＳＫＵの重複が存在します。重複するＳＫＵを、デスクトップに「重複SKU.txt」として書き出しますので、" + vbCrLf +
                        "このファイルを参考にして、重複するＳＫＵ商品をアマゾンから削除してください。削除した商品は、ＳＫＵを変更してアマゾンから再出品してください。" + vbCrLf +
                        "その後、再びデータ取り込みを行ってください。")
                ' As with empty SKUs, the End below terminates the application after the list is
                ' written.
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop & "\重複SKU.txt", sbDupeSKU, False)
                End
            End If

            ' Before the report is applied, every row with both Quantity and SalesPrice above zero
            ' is set to Quantity 0.
            Dim ds As DataSet = ReadDB("SELECT * FROM goods where (goods.Quantity > 0 AND goods.SalesPrice > 0)", "goods")
            If Not ds Is Nothing Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    Dim g As New Goods(dr)
                    g.Quantity = 0
                    dbGoods.UpdateGoods(g)
                Next
            End If
            ' Because the previous step zeroed stocked rows with a positive SalesPrice, this query
            ' now returns stocked rows whose SalesPrice is not positive.
            ds = ReadDB("SELECT * FROM goods where goods.Quantity > 0", "goods")
            AllGoods = New Dictionary(Of String, Goods)
            If Not ds Is Nothing Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    Dim g As New Goods(dr)
                    If Not AllGoods.ContainsKey(g.SKU) Then AllGoods.Add(g.SKU, g)
                Next
            End If


            Dim updateCount As Integer = 0

            Dim OldG As Goods = Nothing
            Dim NewG As Goods = Nothing
            Dim startTime As Date = Now

            For Each pair As KeyValuePair(Of String, SyosaiReport) In dicSKU

                ' Every dicSKU entry passed one of these tests when it was added, so each report
                ' SKU is removed from AllGoods; Remove on an absent key simply returns False.
                If pair.Value.FullfilmentChannel = "AMAZON_JP" _
                    OrElse (IsNumeric(pair.Value.Suryo) _
                    AndAlso CDbl(pair.Value.Suryo) > 0 _
                    AndAlso AllGoods.ContainsKey(pair.Key)) Then
                    AllGoods.Remove(pair.Key)
                End If
                OldG = Nothing
                NewG = Nothing

                Dim dbDic As List(Of Goods) = dbGoods.getGoodsListBySKU(pair.Key)

                ' As in UpdateGoods, the loop variable hides dbGoods, and the last stocked and the
                ' last unstocked row win.
                For Each dbGoods As Goods In dbDic
                    If dbGoods.Quantity > 0 Then
                        NewG = dbGoods
                    Else
                        OldG = dbGoods
                    End If
                Next
                If dbDic.Count = 0 Then
                    Dim newGoods As New Goods
                    setSyosaiReport(newGoods, pair.Value)
                    newGoods.addDB()
                ElseIf Not NewG Is Nothing Then '在庫があるならセット dbがある場合何かの処理をしている事が確実なので同じSKUの在庫ありは全てセット
                    setSyosaiReport(NewG, pair.Value)
                    dbGoods.UpdateGoods(NewG)
                ElseIf Not OldG Is Nothing Then
                    ' A DEFAULT listing whose only row is unstocked gets a new row if that row has
                    ' a positive SalesPrice, and the old row is kept. Otherwise the old row is
                    ' reused, and its FNSKU entry is removed from Yobi.
                    If pair.Value.FullfilmentChannel = "DEFAULT" Then
                        If OldG.SalesPrice > 0 Then
                            Dim newGoods As New Goods
                            setSyosaiReport(newGoods, pair.Value)
                            newGoods.addDB()
                        Else
                            setSyosaiReport(OldG, pair.Value)
                            If OldG.Yobi.Contains("FNSKU") Then
                                ' Yobi is split into key:value lines on CR; Trim drops the LF left
                                ' on each piece. For example, "FNSKU:X1" CRLF "ShipGroup:A"
                                ' becomes "ShipGroup:A" CRLF, and the isNotCvs and isNotCod
                                ' entries just added by setSyosaiReport are kept.
                                Dim strAry() As String = OldG.Yobi.Split(vbCr)
                                Dim sb As New StringBuilder
                                For j = 0 To strAry.Length - 1
                                    If strAry(j).Trim.Length > 0 Then
                                        If strAry(j).Split(":")(0).Trim = "FNSKU" Then
                                            Continue For
                                        End If
                                    End If

                                    If strAry(j).Trim.Length > 0 Then
                                        sb.Append(strAry(j).Trim & vbCrLf)
                                    End If

                                Next
                                OldG.Yobi = sb.ToString
                            End If
                            dbGoods.UpdateGoods(OldG)
                        End If


                    Else
                        setSyosaiReport(OldG, pair.Value)
                        dbGoods.UpdateGoods(OldG)
                    End If
                End If
                ' Same estimate as DisplayStatus, every 100 entries; the local t here hides the
                ' thread field only inside this block.
                If updateCount Mod 100 = 0 Then
                    setCtrl("データ取り込み中　" & updateCount & "/" & dicSKU.Count, txtStatus)
                    If updateCount > 0 Then
                        Dim elapsedTime As TimeSpan = Now.Subtract(startTime)
                        Dim t As Double = elapsedTime.TotalSeconds
                        Dim elapsedSecondForOneItem As Double = CInt(t.ToString) / updateCount
                        Dim RemainingLabourTimeMinuite As Integer = ((dicSKU.Count - updateCount) * elapsedSecondForOneItem / 60)
                        If RemainingLabourTimeMinuite = 0 Then
                            setCtrl("データ読み込み　残り作業時間　：　約 1分未満", txtTime)
                        Else
                            setCtrl("データ読み込み　残り作業時間　：　約 " & RemainingLabourTimeMinuite & "分", txtTime)
                        End If
                    End If
                End If
                updateCount += 1

                Application.DoEvents()

            Next
            setCtrl("データ取り込み中　" & updateCount & "/" & dicSKU.Count, txtStatus)
            setCtrl("完了" & vbCrLf, txtStatus)
            setCtrl("", txtTime)
            setCtrl("在庫数調整で、せど楽のデータベースを更新しています。　処理件数(" & AllGoods.Count & ")" _
            & vbCrLf & txtResult.Text, txtResult)

            ' Stocked rows that the report did not mention are set to zero stock.
            For Each sr As KeyValuePair(Of String, Goods) In AllGoods
                sr.Value.Quantity = 0
                dbGoods.UpdateGoods(sr.Value)
            Next

            ' Groups are joined with a trailing tab; for example, A and B give "A<tab>B<tab>".
            ' btnExec_Click splits with RemoveEmptyEntries, so it counts 2.
            Dim m As String = ""
            For Each s As String In DupeList
                m += s & ControlChars.Tab
            Next

            Parameters.ShipGroup = m
            Dim MessageStr As String = "出品詳細レポート　取り込みが完了しました。"
            ' Only setSyosaiReport failures from this run can have set the flag here; the FBA step
            ' that resets it runs afterwards.
            If isNoDataGet Then
                MessageStr += vbCrLf & "アマゾンカタログに見つからない商品があったため、一部の商品が取り込めませんでした。" & vbCrLf & "詳しくは、「せど楽」のメイン画面のヘルプ→エラーログからご確認ください。"
            End If

            setCtrl(MessageStr & "　処理件数(" & updateCount & "/" & dicSKU.Count & ")" _
            & vbCrLf & txtResult.Text, txtResult)

            ''FBA在庫の更新

            setCtrl("ＦＢＡ出品データ　取り込みを開始します。" _
            & vbCrLf _
            & vbCrLf _
            & txtResult.Text, txtResult)
            ' Runs the FBA update synchronously on this worker thread; its own Catch keeps its
            ' failures from reaching this Try.
            btnFBADataUpdate_Click(Nothing, Nothing)

            'すべてのデータを取り出した日付時刻を保存
            WriteDB("Update exemanage Set ExecTime = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "' Where ExecID = 2")

            setCtrl("全てのデータを取り込みました。エラーメッセージが表示されている場合は、説明に合わせた対応をお願いいたします。" & vbCrLf _
            & vbCrLf _
            & vbCrLf _
            & txtResult.Text, txtResult)
            ' The message box blocks the worker, so Done is set only after it is dismissed; the
            ' wait loop keeps pumping messages meanwhile.
            MsgBox("データ取り込みが完了しました。", , "せど楽")
            isCompleted = True
        Catch ex As Exception
            ' t.Abort raises this exception inside the worker, and the Finally below still runs.
            If TypeOf ex Is Threading.ThreadAbortException Then  ' キャンセルボタンによる処理の中止の場合
            setCtrl("処理がキャンセルされました。" _
            & vbCrLf _
            & vbCrLf _
            & txtResult.Text, txtResult)
            Else
                Dim UserMessage As String = "データ取り込みでエラーが発生しました。"

                ErrorHandler.ProcessError(ex, UserMessage, UserMessage)
            End If
        Finally
            ' Closing a reader that was already closed is allowed, so both are closed again here
            ' whichever way the Try ended.
            If streamShuppin IsNot Nothing Then streamShuppin.Close()
            If reader IsNot Nothing Then reader.Close()
            ' シート取り込み処理が終了したらTrueにする
            Done = True

        End Try

    End Sub
#End Region
#Region "Delegate function"
    ''' <summary>
    ''' Invoke waits until SetText has run on the UI thread, so each call sees the text written by
    ''' the call before it.
    ''' </summary>
    Private Sub setCtrl(obj As Object, Ctrl As Object)
        'バックグラウンドのスレッドからコントロールを操作する。
        'setText()を直接呼び出すことはスレッドセーフではないため、Invoke()経由で呼び出す。
        '直接setteをコールすると、アプリがクラッシュする
        Try

            ' When called from the UI thread, as on the button path, DoEvents lets the window
            ' repaint between updates.
            Application.DoEvents()
            Dim scb As New setTextCallback(AddressOf SetText)
            MyBase.Invoke(scb, New Object() {obj, Ctrl})   ' Invokeでスレッドセーフに呼び出す
            Application.DoEvents()
        Catch ex As Exception
            ' Failures are handed to ErrorHandler and not passed to the caller, so a failed screen
            ' update does not end a run.
            ErrorHandler.ProcessError(ex, "", "")   'エラー処理
        End Try
    End Sub
    ''' <summary>
    ''' Picks an action from the runtime types of the two arguments, and the first matching test
    ''' wins; combinations that match no test do nothing.
    ''' </summary>
    Private Sub SetText(obj As Object, Ctrl As Object)
        If obj Is Nothing And TypeOf (Ctrl) Is TextBox Then  ' フォーカスをセット（引数No1がNothingの場合）
            DirectCast(Ctrl, TextBox).Focus()
            Return
        End If

        ' The timestamp is added in front of the whole text, and callers pass the new message
        ' followed by the old log, so only the newest entry gets the current time.
        If Not (obj Is Nothing) And TypeOf (obj) Is String And TypeOf (Ctrl) Is TextBox And DirectCast(Ctrl, TextBox).Name = "txtResult" Then
            DirectCast(Ctrl, TextBox).Text = Now.ToLongTimeString & " " & obj
            Return
        End If

        If Not (obj Is Nothing) And TypeOf (obj) Is String And TypeOf (Ctrl) Is TextBox Then
            DirectCast(Ctrl, TextBox).Text = obj
            Return
        End If

        If TypeOf (obj) Is Boolean And TypeOf (Ctrl) Is Button Then ' ボタンの有効無効
            DirectCast(Ctrl, Button).Enabled = obj
            Return
        End If

        ' Here the second argument itself is a Cursor, and the form's cursor is replaced with the
        ' first.
        If TypeOf (Ctrl) Is Cursor Then
            Cursor = obj 'カーソルの操作の場合
            Return
        End If

        If TypeOf (obj) Is Boolean And TypeOf (Ctrl) Is CheckBox Then ' checkの有効無効
            DirectCast(Ctrl, CheckBox).Checked = obj
            Return
        End If

        ' Nothing converts to False, so this test always hides the label.
        If obj Is Nothing And TypeOf (Ctrl) Is Label Then
            DirectCast(Ctrl, Label).Visible = obj
            Return
        End If

    End Sub

#End Region

#Region "処理実行ボタンクリックイベント"

    ''' <summary>
    ''' Runs on the UI thread. It prepares the flags, starts DataGet on a worker and polls every 100
    ''' ms, with DoEvents in between, until Done is set or cansel is seen.
    ''' </summary>
    Private Sub btnExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExec.Click
        Try
            Cursor = Cursors.WaitCursor
            btnExec.Enabled = False
            btnQuit.Enabled = False
            Done = False
            isCompleted = False
            isStart = True

            txtResult.Text = Now.ToLongTimeString & " データ取り込みを開始しました。"
            If chkNoDownload.Checked = True Then
                RaiseEvent Message("データ取り込みを開始しました(手動)。")

            Else
                RaiseEvent Message("データ取り込みを開始しました。")

            End If

            '別スレッドで処理を開始
            t = New Threading.Thread(AddressOf DataGet)
            t.Name = "DataGet"
            t.Start()
            ' 少し待ってからメッセージポンプを実行する（Windowsフォームが乱れることがあるため）
            Thread.Sleep(500)
            While Not Done
                Thread.Sleep(100)
                ' 別スレッドが走っている間は処理を入らせない
                Application.DoEvents()
                If cansel Then
                    cansel = False
                    isStart = False
                    ' The abort raises ThreadAbortException in the worker; DataGet's Catch logs
                    ' the cancel, and its Finally sets Done.
                    t.Abort()
                    Application.DoEvents()
                    RaiseEvent Message("データ取り込みがキャンセルされました。")
                    ' Exit Try leaves the loop and goes straight to the Finally, skipping the
                    ' completion report.
                    Exit Try
                End If
            End While

            If Done AndAlso isCompleted Then
                ' ShipGroup is the tab-joined list DataGet stored, and the number of non-empty
                ' entries is the ship-group count shown.
                Dim ar() As String = Parameters.ShipGroup.Split(New Char() {ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim s As String = ""
                If ar.Length > 0 Then
                    s = "(配送グループ" & ar.Length.ToString & "件)"
                End If
                RaiseEvent Message("データ取り込みが完了しました。" & s)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            ' Buttons, cursor and isStart are restored whichever way the wait ended, including
            ' after an exception.
            t.Abort()
            Cursor = Cursors.Default
            btnExec.Enabled = True
            btnQuit.Enabled = True
            isStart = False

        End Try
    End Sub
#End Region

#Region "処理"
    ''' <summary>
    ''' Copies one report entry onto a goods row, then normalises the product ID to an ASIN. The
    ''' title is replaced only when missing or shorter, so "Book" becomes "Book (2nd ed.)" but not
    ''' the other way round. Quantity is copied only when it is numeric. The payment exclusions
    ''' become isNotCvs and isNotCod flags with the value "1" or "0", and Media becomes "FBA" or
    ''' empty by channel. Other channels leave Media unchanged.
    ''' </summary>
    Private Sub setSyosaiReport(GD As Goods, SR As SyosaiReport)
        If Not GD.Title Is Nothing AndAlso GD.Title.Length < SR.SyohinMei.Length Then
            GD.Title = SR.SyohinMei
        ElseIf GD.Title Is Nothing Then
            GD.Title = SR.SyohinMei
        End If

        GD.ExhibitId = SR.SyuppinId
        GD.SKU = SR.SKU
        GD.CurrentPrice = SR.Kakaku
        GD.ExhibitDate = SR.Syuppinbi

        GD.ProductIdType = SR.SyohinIDType

        GD.Comment = SR.Comment
        GD.Condition = SR.Condition
        GD.OverSeaShip = SR.KokugaiHassou
        GD.ProductId = SR.SyohinID


        '新出品レポートデータ
        If IsNumeric(SR.Suryo) Then
            GD.Quantity = SR.Suryo
        End If

        ' Substring tests on the exclusion text; for example, "cvs,cod" sets both flags to "1".
        If SR.SiyousinaiSiharaiHouhou.Contains("cvs") Then
            GD.addYobi("isNotCvs", "1")
        Else
            GD.addYobi("isNotCvs", "0")
        End If

        If SR.SiyousinaiSiharaiHouhou.Contains("cod") Or _
            SR.SiyousinaiSiharaiHouhou.Contains("cash_on_delivery") Then
            GD.addYobi("isNotCod", "1")
        Else
            GD.addYobi("isNotCod", "0")
        End If

        ' ShipGroup is written only when the report has one.
        If SR.ShipGroup <> "" Then
            GD.addYobi("ShipGroup", SR.ShipGroup)
        End If

        'その他のデータ
        If SR.FullfilmentChannel = "AMAZON_JP" Then
            GD.Media = "FBA"
        ElseIf SR.FullfilmentChannel = "DEFAULT" Then
            GD.Media = ""
        End If

        'ＡＳＩＮ商品のJanコードをＡＳＩＮに変更する----------------------------------------

        If GD.ProductIdType = 1 Then
            'ＡＳＩＮに変換する

            If GD.ProductId.Trim.Length = 13 Then
                ' A 13-character ID of type 1 is looked up as an ASIN. If the lookup throws, the
                ' report's ID stays and isNoDataGet is set.
                Try
                    GD.ProductId = GoodsInfo.getASIN(GD.ProductId.Trim)

                Catch ex As Exception

                    isNoDataGet = True
                    ErrorLog(ex.Message, False)

                End Try
            End If

        Else
            'ＪＡＮの場合JANをASINに変換する
            If GD.ProductId.Trim.Length = 10 Then
                ' Any other type with a 10-character ID is treated as an ASIN: its type becomes 1
                ' and no lookup is made.
                GD.ProductIdType = 1

                Exit Sub
            End If
            ' Remaining IDs go through the same lookup, with their type unchanged.
            Try
                GD.ProductId = GoodsInfo.getASIN(GD.ProductId.Trim)
            Catch ex As Exception
                isNoDataGet = True
                ErrorLog(ex.Message, False)
            End Try
        End If
    End Sub
#End Region

#Region "終了処理"

    ''' <summary>
    ''' Records the position of each recognised header column under a canonical key. i counts every
    ''' column, blank and unknown ones included, so positions match the split fields. For example,
    ''' "item-name", an empty column and then "price" give item-name 0 and price 2. Hashtable.Add
    ''' throws on a repeated key, so a header that has two aliases of one column ends the run
    ''' through DataGet's Catch.
    ''' </summary>
    Private Sub set_htSSR(strHead As String)
        ' Shared across runs, so old positions are removed first.
        htSSR.Clear()
        Dim ary() As String = strHead.Split(ControlChars.Tab)
        Dim i As Integer = 0
        For Each s As String In ary
            Select Case s
                Case "item-name", "商品名"
                    htSSR.Add("item-name", i)
                Case "listing-id", "出品ID"
                    htSSR.Add("listing-id", i)
                Case "seller-sku", "出品者SKU"
                    htSSR.Add("seller-sku", i)
                Case "price", "価格"
                    htSSR.Add("price", i)
                Case "quantity", "数量"
                    htSSR.Add("quantity", i)
                Case "open-date", "出品日"
                    htSSR.Add("open-date", i)
                Case "product-id-type", "商品IDタイプ"
                    htSSR.Add("product-id-type", i)
                Case "item-note", "コメント", "コンディション説明"
                    htSSR.Add("item-note", i)
                Case "item-condition", "コンディション"
                    htSSR.Add("item-condition", i)
                Case "will-ship-internationally", "国外へ配送可"
                    htSSR.Add("will-ship-internationally", i)
                Case "expedited-shipping", "迅速な配送"
                    htSSR.Add("expedited-shipping", i)
                Case "product-id", "商品ID"
                    htSSR.Add("product-id", i)
                Case "pending-quantity", "在庫数"
                    htSSR.Add("pending-quantity", i)
                Case "fulfillment-channel", "フルフィルメント・チャンネル"
                    htSSR.Add("fulfillment-channel", i)
                Case "optional-payment-type-exclusion", "使用しない支払い方法"
                    htSSR.Add("optional-payment-type-exclusion", i)
                    ' The exclusion column is also stored under a second key, with the same index.
                    htSSR.Add("sale-price-points-percent", i)
                Case "scheduled-delivery-sku-set", "配送日時指定SKUリスト"
                    htSSR.Add("scheduled-delivery-sku-set", i)
                Case "merchant-shipping-group", "merchant-shipping-group"
                    htSSR.Add("merchant-shipping-group", i)
                Case "BusinessPrice", "法人価格"
                    htSSR.Add("BusinessPrice", i)
                Case "QuantityPriceType", "数量割引のタイプ"
                    htSSR.Add("QuantityPriceType", i)
                Case "QuantityLowerBound1", "数量の下限1"
                    htSSR.Add("QuantityLowerBound1", i)
                Case "QuantityPrice1", "数量割引1"
                    htSSR.Add("QuantityPrice1", i)
                Case "QuantityLowerBound2", "数量の下限2"
                    htSSR.Add("QuantityLowerBound2", i)
                Case "QuantityPrice2", "数量割引2"
                    htSSR.Add("QuantityPrice2", i)
                Case "QuantityLowerBound3", "数量の下限3"
                    htSSR.Add("QuantityLowerBound3", i)
                Case "QuantityPrice3", "数量割引3"
                    htSSR.Add("QuantityPrice3", i)
                Case "QuantityLowerBound4", "数量の下限4"
                    htSSR.Add("QuantityLowerBound4", i)
                Case "QuantityPrice4", "数量割引4"
                    htSSR.Add("QuantityPrice4", i)
                Case "QuantityLowerBound5", "数量の下限5"
                    htSSR.Add("QuantityLowerBound5", i)
                Case "QuantityPrice5", "数量割引5"
                    htSSR.Add("QuantityPrice5", i)
                Case ""
                Case Else
                    ' Unknown names are reported through the Message event with an "S:" prefix and
                    ' do not stop the run.
                    RaiseEvent Message("S:出品詳細レポートに読み取りできない項目「" & s & "」がありました。")
            End Select
            i += 1
        Next
    End Sub

#End Region

#Region "その他のイベント"
    Private Sub frmFBADataConvert_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' 何らかのエラー後に（DBでエラー後に）、現在処理中
        ' の内容が残らないようにテキストをクリアする
        txtResult.Text = ""

    End Sub

#End Region

#Region "レポート読み込み処理"
    ''' <summary>
    ''' Downloads one report for the period from 2000-01-01 to today into FilePath. On failure it
    ''' deletes the file, sets ErrorMsg to a user message chosen from the exception text, and logs
    ''' the error. A ThreadAbortException is re-thrown so that a cancel still reaches DataGet; any
    ''' other outer error is only shown.
    ''' </summary>
    Private Sub GetReport(FilePath As String, FileName As String, FileID As String, ByRef ErrorMsg As String)

        Try
            Dim FromDate, ToDate As DateTime

            FromDate = #1/1/2000#
            ToDate = CDate(Today.ToShortDateString)

            If Not IsDate(FromDate) Then Throw New ApplicationException("開始日がおかしいです。")

            If Not IsDate(ToDate) Then Throw New ApplicationException("終了日がおかしいです。")

            Application.DoEvents()

            Dim SellerIDName As String = SellerID
            Application.DoEvents()

            Try

                ' Only a numeric report ID leads to a download; anything else throws and ends in
                ' the cleanup below.
                Dim ReportID As String = GetMWSReportID(FileID, FromDate, ToDate)
                If ReportID IsNot Nothing AndAlso IsNumeric(ReportID) Then
                    setCtrl(FileName & "　ダウンロード開始" & vbCrLf _
                            & vbCrLf _
                            & txtResult.Text, txtResult)

                    CreateFileMwsReport(ReportID, FilePath)
                Else
                    Throw New ApplicationException("レポートＩＤ取得できず" & SellerIDName)
                End If

                'フォルダーが存在しなければ作成する。
                If Not My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\Report") Then
                    My.Computer.FileSystem.CreateDirectory(My.Application.Info.DirectoryPath & "\Report")
                End If
            Catch ex As Exception
                ' Deleting the file is what lets DataGet tell from FileExists that the download
                ' failed.
                System.IO.File.Delete(FilePath)
                ' The longer message is tested first; it does not contain "Access denied", so the
                ' two cases do not overlap.
                If ex.Message.Contains("Access to Reports.RequestReport is denied") Then
                    ErrorMsg = "アマゾンのMWSまたはSP-APIから接続を拒否されました。MWS、SP-API設定をご確認ください。"
                    setCtrl(ErrorMsg & vbCrLf _
                            & vbCrLf _
                            & txtResult.Text, txtResult)
                ElseIf ex.Message.Contains("Access denied") Then
                    ErrorMsg = "小口なので、アマゾンのMWSから接続を拒否されました。大口に変更してください。"
                    setCtrl(ErrorMsg & vbCrLf _
                            & vbCrLf _
                            & txtResult.Text, txtResult)
                ElseIf ex.Message.Contains("OutOfMemory") Then
                    ErrorMsg = "アマゾンで管理している商品点数に対してパソコンのメモリが足りず処理できません。" + vbCrLf +
                                "パソコンを再起動してから再実行するか、" + vbCrLf +
                                "エクセルファイルの取り込み機能などを使い、" + vbCrLf +
                                "販売済みの不要なSKUを削除してください。"
                    setCtrl(ErrorMsg & vbCrLf _
                            & vbCrLf _
                            & txtResult.Text, txtResult)
                    ErrorLog(ex.ToString, False)
                Else
                    ErrorMsg = "レポートをダウンロード出来ませんでした。MWS登録設定、SP-API設定やセラーセントラルで出品している事をご確認ください。"
                    setCtrl(ex.ToString & vbCrLf _
                            & vbCrLf _
                            & txtResult.Text, txtResult)
                    ErrorLog(ex.ToString, False)
                End If

                ErrorLog("frmFBADataConverter#GetReport() " & ex.Message, True)
            End Try
            ' Reached after success and after a handled failure alike; callers judge success by
            ' whether the file exists.
            setCtrl(FileName & "　ダウンロード完了" & vbCrLf _
                            & txtResult.Text, txtResult)

        Catch ex As Exception
            If TypeOf ex Is Threading.ThreadAbortException Then  ' キャンセルボタンによる処理の中止の場合
                Throw ex
            Else
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The status call returns "STATUS,ID". For example, "DONE,12345" gives the status "DONE" and
    ''' the ID "12345". Only the status words displayed depend on SpApiOAuthFlag (FATAL, CANCELLED
    ''' and DONE versus _DONE_NO_DATA_, _CANCELLED_ and _DONE_). The ID is returned whatever the
    ''' status, and GetReport rejects it if it is not numeric. A missing comma fails the index and
    ''' is wrapped as an ApplicationException.
    ''' </summary>
    Private Function GetMWSReportID(reportType As String, startDate As Date, endDate As Date) As String

        Try
            'レポートの確認用ステータスを返す
            setCtrl("・・処理中・・（" & "レポートの生成確認" & "）" _
                            & vbCrLf _
                            & txtResult.Text, txtResult)

            Dim status As String = UtilAzure.ExcuteGetReportStatusIdMwsApi(reportType, startDate, endDate)
            Dim statusStr As String = status.Split(","c)(0)
            Dim ReportId As String = status.Split(","c)(1)
            Application.DoEvents()
            If SpApiOAuthFlag Then

                If statusStr.Equals("FATAL") Then
                    setCtrl("レポートの処理がエラーにより中断されました。" & vbCrLf _
                            & txtResult.Text, txtResult)
                    Application.DoEvents()

                ElseIf statusStr.Equals("CANCELLED") Then
                    setCtrl("アマゾンでレポートの作成がキャンセルされました。" & vbCrLf _
                            & txtResult.Text, txtResult)
                    Application.DoEvents()

                ElseIf statusStr.Equals("DONE") Then
                    setCtrl("アマゾンでレポートの作成が終了しました。" & vbCrLf _
                            & txtResult.Text, txtResult)
                    Application.DoEvents()

                End If
            Else
                If statusStr.Equals("_DONE_NO_DATA_") Then
                    setCtrl("アマゾンでレポートがありませんでした。" & vbCrLf _
                            & txtResult.Text, txtResult)
                    Application.DoEvents()

                ElseIf statusStr.Equals("_CANCELLED_") Then
                    setCtrl("アマゾンでレポートの作成がキャンセルされました。" & vbCrLf _
                            & txtResult.Text, txtResult)
                    Application.DoEvents()

                ElseIf statusStr.Equals("_DONE_") Then
                    setCtrl("アマゾンでレポートの作成が終了しました。" & vbCrLf _
                            & txtResult.Text, txtResult)
                    Application.DoEvents()

                End If
            End If

            Return ReportId

        Catch ex As Exception
            If TypeOf ex Is Threading.ThreadAbortException Then  ' キャンセルボタンによる処理の中止の場合
                Throw ex
            Else
                Throw New ApplicationException("レポート生成確認中エラー", ex)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Streams the report into filePath, truncating any existing file through FileMode.Create; the
    ''' Using blocks dispose of both streams even when the copy throws.
    ''' </summary>
    Private Sub CreateFileMwsReport(reportID As String, filePath As String)
        If SpApiOAuthFlag Then
            Using sReport As Stream = UtilAzure.ExcuteSpApiGetReport(reportID)

                Using fs As New FileStream(filePath, FileMode.Create, FileAccess.Write)
                    sReport.CopyTo(fs)
                End Using
            End Using

        Else
            Using sReport As Stream = UtilAzure.ExcuteGetReportMwsApi(reportID)

                Using fs As New FileStream(filePath, FileMode.Create, FileAccess.Write)
                    sReport.CopyTo(fs)
                End Using
            End Using

        End If
    End Sub
#End Region

    '処理中止ボタンがクリックされた場合
    Private Sub btnCansel_Click(sender As Object, e As EventArgs) Handles btnCansel.Click
        ' Only sets flags, and the wait loop in btnExec_Click stops the worker. Clearing isStart
        ' at once lets the window close even before that loop has aborted the thread.
        Try
            cansel = True
            isStart = False
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

End Class

End Namespace
