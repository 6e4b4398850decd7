' Downloads the seller's all-listings report, turns new listings into goods records and saves
' them, doing the work on a background thread. btnExec_Click starts DataGet on a worker thread and
' keeps pumping the UI until DataGet sets Done or the cansel flag is raised. DataGet gets the file
' through GetReport, which calls GetMWSReportID and then CreateFileMwsReport. It maps the header
' columns with set_htSSR, then filters and de-duplicates rows into SyosaiImportReport objects. For
' SKUs not yet in the database it builds Goods with setSyosaiImportReport and saves them, then
' merges shipping groups through CreateShipGroup. Worker-side UI updates go through setCtrl, which
' marshals to the UI thread. The threads coordinate through the flags isStart, cansel, Done,
' isCompleted and isNoDataGet.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports Symeren.CoreComponent.Text

Namespace Symeren
''' <summary>
''' One instance runs at most one import at a time, because btnExec is disabled while a run is in
''' progress. The Shared members are common to every instance of the form.
''' </summary>
Public Class frmFBADataImport

#Region "変数&定数"

    Public MainFrm As frmMain
    Dim AllGoods As Dictionary(Of String, Goods)

    Public Shared objLock As Object = New Object

    REM FBA4からMWS関連
    Public Shared myConnection As OleDbConnection = New OleDbConnection
    Public Shared myAdapter As New OleDbDataAdapter
    Public Shared myCmd As New OleDbCommand
    REM MWSの必要項目
    ''' <summary>
    ''' 出品詳細レポート取得用ヘッダ情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared htSSR As New Hashtable

    Public Shared MarketplaceId As String = "A1VC38T7YXB528"   'MarketplaceID
    REM 2013/01/15
    Public Shared awsAccessKeyId As String = "YOUR_AWS_ACCESS_KEY_ID"
    Public Shared awsSecretAccessKey As String = "YOUR_AWS_SECRET_ACCESS_KEY"

    ''' <summary>
    ''' Set on the worker thread by setSyosaiImportReport when a product-code lookup throws. DataGet
    ''' reads it only when it builds the final result message.
    ''' </summary>
    Dim isNoDataGet As Boolean      'MWSでデータを参照できない場合 True 
#End Region

#Region "初期処理"
#Region "Public Methods"
    ''' <summary>
    ''' This constructor leaves MainFrm unset. The overload below supplies the calling main form.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'このメソッドは、Windows フォーム デザイナーで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>新しい frmFBADataImport クラスの新しいインスタンスを初期化します。</summary>
    ''' <param name="_mainfrm">呼び出し元のフォーム(frmMain)</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal _MainFrm As frmMain)
        MyBase.New()

        'このメソッドは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.MainFrm = _MainFrm
    End Sub

    ''' <summary> フォームが閉じる事を許可するかを確認します。</summary>
    Private Sub frmFBADataImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' isStart stays True from the start click until the run finishes or is cancelled, so the
        ' window cannot be closed while the worker thread is still running.
        If isStart Then
            MsgBox("データ取り込み中です。データ取り込みをキャンセルしてから終了してください。", MsgBoxStyle.Critical, "確認メッセージ")
            e.Cancel = True
        Else
            ' Clears the main form's reference to this window once it is allowed to close.
            Me.MainFrm.FBADataImportFrm = Nothing
        End If
    End Sub
#End Region
#End Region

#Region "データ取り込み処理(FBA4)"

#Region "Public Method"
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' Close goes through FormClosing, so the isStart check still applies here.
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Runs on the worker thread started by btnExec_Click and must not touch controls directly.
    ''' Every screen update goes through setCtrl. Each early exit that sets cansel makes the polling
    ''' loop in btnExec_Click treat the run as cancelled. The Finally block always sets Done, so
    ''' that loop ends on every path, including errors and aborts.
    ''' </summary>
    Private Sub DataGet()
        Dim iCount As Integer
        ' Declared outside the Try so the Finally block can close the reader on any exit.
        Dim sr As StreamReader = Nothing

        REM 2010/02/04
        If Now.ToShortTimeString.Contains("午") _
            OrElse Now.ToShortDateString.Contains("(") Then
            ' Refuses to run when the clock shows AM/PM markers (午前/午後) or a weekday in
            ' parentheses. Later steps turn dates into strings and back, such as GetReport's end
            ' date and the stored base date, and those conversions depend on the plain format.
            MsgBox("日付の表示が不適切です。右下の時計が、" + vbCrLf + "16:59" + vbCrLf + "2013/06/01" + vbCrLf + "などと　表示されるように設定してください。" + vbCrLf + vbCrLf + "午前、午後、曜日が表示されていると正常動作しません")
            ' Raising cansel lets the polling loop in btnExec_Click stop this thread and report
            ' cancellation.
            cansel = True
            isStart = False
            Exit Sub
        End If

        Try

            REM 出品詳細レポートダウンロード
            Dim FilePath As String = My.Application.Info.DirectoryPath & "\Report\stock_detail.txt"     'レポートファイル

            REM 古いレポートを削除
            Try
                ' The folder must exist before File.Delete. In a missing folder the delete throws,
                ' while a missing file in an existing folder is simply ignored.
                If Not My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\Report") Then
                    My.Computer.FileSystem.CreateDirectory(My.Application.Info.DirectoryPath & "\Report")
                End If
                ' Removing the old report means the FileExists check below can only pass for a
                ' file downloaded in this run.
                File.Delete(FilePath)
            Catch ex As Exception
                ' An exception is tolerated only when its text has the runtime's Japanese "part of
                ' the path could not be found" wording. Any other failure, such as the file being
                ' held open, stops the import.
                If Not ex.ToString.Contains("一部が見つかりませんでした。") Then
                    MsgBox("古いレポートの削除ができませんでした。" + Chr(13) + "エクセルなどでファイルを開いている場合は閉じて" + Chr(13) + "再度やり直してください。")
                    cansel = True
                    isStart = False
                    Exit Sub
                End If
            End Try

            Dim msg As String = ""
            ' GetReport reports failures only through msg and does not throw for them. Success
            ' needs both an empty msg and an existing file.
            GetReport(FilePath, "出品詳細レポート", "_GET_MERCHANT_LISTINGS_ALL_DATA_", msg)        '出品詳細
            Application.DoEvents()

            REM 出品詳細レポートが無い場合は終了
            If msg <> "" OrElse Not My.Computer.FileSystem.FileExists(FilePath) Then
                REM MWSからの受領メールがあるのにでデータが取得出来ない場合
                If msg <> "" Then
                    MsgBox(msg, MsgBoxStyle.Critical, "データ取り込み")
                Else
                    MsgBox("レポートをダウンロード出来ませんでした。MWS登録設定や、セラーセントラルで出品している事をご確認ください。", MsgBoxStyle.Critical, "データ取り込み")
                End If
                cansel = True
                isStart = False
                Exit Sub
            End If

            ' The report is read with whatever encoding CharCode.DetectFileEncoding reports. If
            ' detection throws, the import stops.
            Dim fileEncoding As Encoding = Nothing
            Try
                '2018/10/31 文字コード判別をアップデート
                fileEncoding = CharCode.DetectFileEncoding(FilePath)
            Catch ex As Exception
                MsgBox("ファイルの文字コードを判別できませんでした。")
                cansel = True
                isStart = False
                Exit Sub
            End Try

            ' Only listings opened on or after this base date are imported. With no stored value,
            ' or one TryParse rejects, it falls back to one month before now. For example, a
            ' listing opened 40 days ago is then skipped and one opened 20 days ago is kept.
            Dim baseDateStr = Parameters.ImportBaseDate
            Dim baseDate = Now
            If String.IsNullOrEmpty(baseDateStr) OrElse Not DateTime.TryParse(baseDateStr, baseDate) Then
                baseDate = Now.AddMonths(-1)
            End If

            ' Status lines are put in front of the existing text, so the newest message appears at
            ' the top of txtResult.
            setCtrl("出品詳細レポート　取り込みを開始します。" + vbCrLf + vbCrLf + txtResult.Text, txtResult)

            REM 出品詳細レポートから出品中の商品を取得
            sr = New StreamReader(FilePath, fileEncoding)
            Dim strTemp As String

            ' The first line is the header. If it is missing, the file is empty and the method
            ' returns without setting cansel. Done is still set in Finally, isCompleted stays
            ' False, and no completion message is raised.
            strTemp = sr.ReadLine '先頭1行読み飛ばし
            If strTemp Is Nothing Then
                MsgBox("レポートがありませんでした。セラーセントラルで出品している事をご確認ください。", MsgBoxStyle.Critical, "データ取り込み")
                Return
            Else
                ' The column map must be built from this header before any data row is parsed.
                set_htSSR(strTemp.Trim)
            End If

            iCount = 0

            ' Keyed by SKU and holding one row per SKU. listSKUList keeps the same SKUs in order
            ' of first appearance for the database lookup below.
            Dim dicSyosaiImportReport As New Dictionary(Of String, SyosaiImportReport)
            ' Collects SKUs that appear on conflicting rows. A SKU can be added more than once.
            Dim listKanziSKUList As New List(Of String)
            Dim listDOBURISKUList As New List(Of String)
            Dim SKUnashiReport As New List(Of SyosaiImportReport)
            Dim listSKUList As New List(Of String)
            ' Lines already seen are skipped, so an exact repeat of a line never reaches the
            ' duplicate-SKU logic.
            Dim listRead = New List(Of String)
            Dim listShipGroup As New List(Of String)
            Do
                strTemp = sr.ReadLine
                If strTemp Is Nothing Then Exit Do
                If listRead IsNot Nothing Then
                    If listRead.Contains(strTemp) Then Continue Do
                End If
                listRead.Add(strTemp)

                If strTemp.Trim <> "" Then
                    Dim lines() As String = strTemp.Split(ControlChars.Tab)

                    REM 項目数が進行中以外をスキップ
                    If lines.Length <= 12 Then Continue Do

                    Dim syosai As New SyosaiImportReport(lines)

                    ' Status 1 is logged as a possible catalog deletion and skipped. Status 2 is
                    ' skipped without a message. Every other status goes on to the date check.
                    Select Case syosai.Status
                        Case 1
                            REM カタログ削除の疑い
                            setCtrl("カタログ削除の疑いがあるので取り込みをパスします。 SKU:" + syosai.SKU + vbCrLf + vbCrLf + txtResult.Text, txtResult)
                            Continue Do
                        Case 2
                            Continue Do
                    End Select

                    ' Rows older than baseDate are ignored completely, including their shipping
                    ' group.
                    If syosai.Syuppinbi >= baseDate Then

                        ' Merchant-fulfilled rows count only when the quantity is numeric and
                        ' above zero. For example, "3" is kept, while "0" or a blank is dropped.
                        If syosai.FullfilmentChannel.Trim = "DEFAULT" AndAlso _
                            IsNumeric(syosai.Suryo) AndAlso _
                            CDbl(syosai.Suryo) > 0 Then
                            REM 出品中の商品のみカウントアップ
                            iCount += 1
                            REM SKUがない商品を抜き出す
                            If syosai.SKU = "" Then
                                ' The blank-SKU row still goes into the dictionary under the empty
                                ' key, but any entry in this list ends the program before anything
                                ' is saved.
                                SKUnashiReport.Add(syosai)
                            End If

                            ' The first row for a SKU wins. A later row with the same SKU that
                            ' matches in every listed field except price is treated as the same
                            ' listing. Any other difference marks the SKU as a duplicate.
                            If Not dicSyosaiImportReport.ContainsKey(syosai.SKU) Then
                                dicSyosaiImportReport.Add(syosai.SKU, syosai)
                                listSKUList.Add(syosai.SKU)
                            ElseIf dicSyosaiImportReport(syosai.SKU).Comment = syosai.Comment AndAlso _
                                dicSyosaiImportReport(syosai.SKU).Condition = syosai.Condition AndAlso _
                                dicSyosaiImportReport(syosai.SKU).ExpeditedShipping = syosai.ExpeditedShipping AndAlso _
                                dicSyosaiImportReport(syosai.SKU).FullfilmentChannel = syosai.FullfilmentChannel AndAlso _
                                dicSyosaiImportReport(syosai.SKU).KokugaiHassou = syosai.KokugaiHassou AndAlso _
                                dicSyosaiImportReport(syosai.SKU).SiyousinaiSiharaiHouhou = syosai.SiyousinaiSiharaiHouhou AndAlso _
                                dicSyosaiImportReport(syosai.SKU).Suryo = syosai.Suryo AndAlso _
                                dicSyosaiImportReport(syosai.SKU).SyohinID = syosai.SyohinID AndAlso _
                                dicSyosaiImportReport(syosai.SKU).SyohinMei = syosai.SyohinMei AndAlso _
                                dicSyosaiImportReport(syosai.SKU).Syuppinbi = syosai.Syuppinbi AndAlso _
                                dicSyosaiImportReport(syosai.SKU).SyuppinId = syosai.SyuppinId AndAlso _
                                dicSyosaiImportReport(syosai.SKU).ZaikoSu = syosai.ZaikoSu Then

                                ' For such repeats the higher price is kept. For example, a stored
                                ' price of 1000 is replaced by a repeat priced at 1200, but not by
                                ' one priced at 900.
                                If dicSyosaiImportReport(syosai.SKU).Kakaku < syosai.Kakaku Then
                                    dicSyosaiImportReport(syosai.SKU) = syosai
                                End If
                            Else
                                listKanziSKUList.Add(syosai.SKU)
                            End If

                            If UtilSymeren.IsZenkaku(syosai.SKU) Then
                                listDOBURISKUList.Add(syosai.SKU)
                            End If
                        ElseIf syosai.FullfilmentChannel.Trim = "AMAZON_JP" AndAlso String.IsNullOrEmpty(syosai.Suryo) Then

                            REM SKUがない商品を抜き出す
                            If syosai.SKU = "" Then
                                SKUnashiReport.Add(syosai)
                            End If

                            If Not dicSyosaiImportReport.ContainsKey(syosai.SKU) Then
                                dicSyosaiImportReport.Add(syosai.SKU, syosai)
                                listSKUList.Add(syosai.SKU)
                            Else
                                listKanziSKUList.Add(syosai.SKU)
                            End If

                            If UtilSymeren.IsZenkaku(syosai.SKU) Then
                                listDOBURISKUList.Add(syosai.SKU)
                            End If
                        End If

                        ' Shipping group names are collected, trimmed and without repeats, from
                        ' every row that passed the date check, whichever channel branch it took.
                        If syosai.ShipGroup.Trim <> "" Then
                            If listShipGroup.IndexOf(syosai.ShipGroup.Trim) < 0 Then
                                listShipGroup.Add(syosai.ShipGroup.Trim)
                            End If
                        End If
                    End If
                End If
            Loop
            sr.Close()
            '***************************************************************
            '************      SKUのない商品リストを作成   *****************
            '***************************************************************
            If SKUnashiReport.Count > 0 Then
                Dim sb As New StringBuilder()
                For Each item In SKUnashiReport
                    sb.Append(item.SyohinMei + vbTab + item.SyohinID + vbCrLf)
                Next
                REM 警告出力
                MsgBox("ＳＫＵのない商品が存在します。ＳＫＵのない商品のリストを、デスクトップに「SKUなしリスト.txt」として書き出しますので、" + vbCrLf + "このファイルを参考にして、ＳＫＵのない商品をアマゾンから削除してください。削除した商品は、ＳＫＵを付けてアマゾンから再出品してください。" + vbCrLf + "その後、再びデータ取り込みを行ってください。")
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop + "\SKUなしリスト.txt", sb.ToString, False)
                End
            End If

            ' Same handling for conflicting SKUs: the list is written to the desktop and the
            ' application ends before any goods are added.
            If listKanziSKUList.Count > 0 Then

                Dim sb As New StringBuilder()
                For Each item In listKanziSKUList
                    sb.Append(item + vbCrLf)
                Next

                REM 警告出力
                MsgBox("ＳＫＵの重複が存在します。重複するＳＫＵを、デスクトップに「重複SKU.txt」として書き出しますので、" + vbCrLf + "このファイルを参考にして、重複するＳＫＵ商品をアマゾンから削除してください。削除した商品は、ＳＫＵを変更してアマゾンから再出品してください。" + vbCrLf + "その後、再びデータ取り込みを行ってください。")
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop + "\重複SKU.txt", sb.ToString, False)
                End
            End If

            ' One database query returns the SKUs that already exist. Only the other SKUs become
            ' new Goods, and existing records are not changed by this import. iCount is reused
            ' from here as a progress counter.
            Dim existSkuSet = DataBase.dbGoods.getExistSKUSetBySKU(listSKUList)
            iCount = 0
            Dim listGoods As New List(Of Goods)
            For Each item In dicSyosaiImportReport
                If Not existSkuSet.Contains(item.Key) Then
                    REM DB未登録なら生成する
                    Dim GD As New Goods
                    setSyosaiImportReport(GD, item.Value)
                    listGoods.Add(GD)
                End If
                ' Progress is shown when iCount is 0, 100, 200 and so on, to limit the number of
                ' Invoke round trips.
                If iCount Mod 100 = 0 Then
                    setCtrl("データ読み込み中　" + iCount.ToString + "/" + dicSyosaiImportReport.Count.ToString, txtStatus)
                End If
                iCount += 1
                Application.DoEvents()
            Next
            setCtrl("データ読み込み中　" + iCount.ToString + "/" + dicSyosaiImportReport.Count.ToString, txtStatus)

            Dim start As DateTime = Now
            iCount = 0
            For Each item In listGoods
                item.addDB()

                If iCount Mod 100 = 0 Then
                    setCtrl("データ取り込み中　" + iCount.ToString + "/" + dicSyosaiImportReport.Count.ToString, txtStatus)
                    If iCount > 0 Then
                        Dim span = Now.Subtract(start)

                        ' The estimate uses the average whole seconds per saved item. For example,
                        ' 200 items in 50 s gives 0.25 s each. With 1000 entries, (1000-200)*0.25
                        ' = 200 s, and 200/60 rounds to 3 minutes. Any result that rounds to 0 is
                        ' shown as under one minute.
                        Dim avg = (CInt(span.TotalSeconds.ToString)) / iCount

                        If CInt(((dicSyosaiImportReport.Count - iCount) * avg) / 60) = 0 Then
                            setCtrl("データ取り込み　残り作業時間　：　約 1分未満", txtTime)
                        Else
                            setCtrl("データ取り込み　残り作業時間　：　約 " & CInt(((dicSyosaiImportReport.Count - iCount) * avg) / 60) & "分", txtTime)
                        End If
                    End If
                End If
                iCount += 1
                Application.DoEvents()
            Next

            setCtrl("データ取り込み中　" + iCount.ToString + "/" + listGoods.Count.ToString, txtStatus)
            setCtrl("完了" + vbCrLf, txtStatus)
            setCtrl("", txtTime)

            ' Shipping groups are merged into the stored list even when no new goods were added.
            CreateShipGroup(listShipGroup)

            REM 結果をメッセージ表示
            Dim resultMessege As String = "出品詳細レポート　取り込みが完了しました。"
            If isNoDataGet Then
                resultMessege += vbCrLf + "アマゾンカタログに見つからない商品があったため、一部の商品が取り込めませんでした。" + vbCrLf & "詳しくは、「brasanex」のメイン画面のヘルプ→エラーログからご確認ください。"
            End If

            setCtrl(resultMessege + "　処理件数(" & iCount & "/" & listGoods.Count & ")" & vbCrLf + txtResult.Text, txtResult)

            ' The next run starts from the newest listing date saved here. Rows with exactly that
            ' date are read again, but their SKUs then exist in the database and are skipped. When
            ' nothing was added, the previous base date is kept.
            If listGoods.Count > 0 Then
                Parameters.ImportBaseDate = listGoods.Max(Function(x) x.ExhibitDate)
            End If

            setCtrl("全てのデータを取り込みました。エラーメッセージが表示されている場合は、説明に合わせた対応をお願いいたします。" + vbCrLf + vbCrLf + vbCrLf + txtResult.Text, txtResult)
            MsgBox("データ取り込みが完了しました。", MsgBoxStyle.OkOnly, "brasanex")
            ' Only a run that reaches this point sets isCompleted, which btnExec_Click needs
            ' before it raises the completion message.
            isCompleted = True

        Catch ex As Exception
            ' Cancellation aborts this thread, and the resulting ThreadAbortException lands here.
            ' It is reported as a cancellation, not passed to ErrorHandler.
            If TypeOf (ex) Is System.Threading.ThreadAbortException Then
                setCtrl("処理がキャンセルされました。" + vbCrLf + vbCrLf + txtResult.Text, txtResult)
            Else
                Dim message As String = "データ取り込みでエラーが発生しました。"
                ErrorHandler.ProcessError(ex, message, message)
            End If
        Finally
            If sr IsNot Nothing Then sr.Close()
            Done = True
        End Try


    End Sub

    ''' <summary>
    ''' Appends newly seen groups to the stored tab-separated list, keeping the stored order first
    ''' and matching exactly. For example, stored "A&lt;tab&gt;B" plus [B, C] becomes
    ''' "A&lt;tab&gt;B&lt;tab&gt;C". The parameter is written only when the merged list is not
    ''' empty.
    ''' </summary>
    Private Sub CreateShipGroup(shipGroupList As List(Of String))
        Dim storedShipGroups = Parameters.ShipGroup
        Dim hasValueList As List(Of String) = New List(Of String)
        If Not String.IsNullOrEmpty(storedShipGroups) Then
            hasValueList = storedShipGroups.Split(vbTab).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList()
        End If
        For Each carrier In shipGroupList
            If Not hasValueList.Any(Function(x) x.Equals(carrier)) Then
                hasValueList.Add(carrier)
            End If
        Next

        If hasValueList.Count > 0 Then
            Parameters.ShipGroup = String.Join(vbTab, hasValueList)
        End If
    End Sub

    Delegate Sub setTextCallback(ByVal obj As Object, ByVal Ctrl As Object)

    ''' <summary>デリゲート</summary>
    ''' <param name="obj">デリゲートに渡すオブジェクト</param>
    ''' <param name="Ctrl">コントロール</param>
    ''' <remarks></remarks>
    Private Sub setCtrl(ByVal obj As Object, ByVal Ctrl As Object)
        Try
            Application.DoEvents()

            Dim setDeleg As New setTextCallback(AddressOf SetText)

            Invoke(setDeleg, New Object() {obj, Ctrl})

            Application.DoEvents()
        Catch ex As Exception
            Call ErrorHandler.ProcessError(ex, String.Empty, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the action from the runtime types of obj and Ctrl, and the first matching branch
    ''' wins. Strings sent to txtResult get the current time in front, strings sent to other
    ''' TextBoxes are shown as they are, and Booleans set Button.Enabled or CheckBox.Checked.
    ''' </summary>
    Private Sub SetText(ByVal obj As Object, ByVal Ctrl As Object)
        If obj Is Nothing And TypeOf Ctrl Is TextBox Then
            CType(Ctrl, TextBox).Focus()
        ElseIf Not obj Is Nothing And TypeOf obj Is String And TypeOf Ctrl Is TextBox And CType(Ctrl, TextBox).Name = "txtResult" Then
            CType(Ctrl, TextBox).Text = Date.Now.ToLongTimeString & " " & obj
        ElseIf Not obj Is Nothing And TypeOf obj Is String And TypeOf Ctrl Is TextBox Then
            CType(Ctrl, TextBox).Text = obj
        ElseIf TypeOf obj Is Boolean And TypeOf Ctrl Is Button Then
            CType(Ctrl, Button).Enabled = obj
        ElseIf TypeOf Ctrl Is Cursor Then
            Me.Cursor = obj
        ElseIf TypeOf obj Is Boolean And TypeOf Ctrl Is CheckBox Then
            CType(Ctrl, CheckBox).Checked = obj
        ElseIf obj Is Nothing And TypeOf Ctrl Is Label Then
            CType(Ctrl, Label).Visible = obj
        End If
    End Sub

    Dim isStart As Boolean
    ''' <summary>
    ''' Shared, so subscribers get progress and warning text from any instance. set_htSSR's warnings
    ''' start with "S:".
    ''' </summary>
    Public Shared Event Message(ByVal msg As String)

    ''' <summary>
    ''' Set by the cancel button or by DataGet's early exits, and polled by btnExec_Click about
    ''' every 100 ms.
    ''' </summary>
    Dim cansel As Boolean
    ''' <summary>
    ''' Stays inside the handler for the whole import. The polling loop keeps the window responsive
    ''' and lets setCtrl's Invoke calls get through. The Finally block always stops the worker and
    ''' re-enables the buttons, whether the run finished, was cancelled or failed.
    ''' </summary>
    Private Sub btnExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExec.Click
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            btnExec.Enabled = False
            btnQuit.Enabled = False
            Done = False
            isCompleted = False
            isStart = True

            txtResult.Text = Date.Now.ToLongTimeString & " データ取り込みを開始しました。"

            RaiseEvent Message("データ取り込みを開始しました。")

            t = New Threading.Thread(AddressOf DataGet)
            t.Name = "DataGet"
            t.Start()
            System.Threading.Thread.Sleep(500)
            Do Until Done
                System.Threading.Thread.Sleep(100)
                Application.DoEvents()
                ' The flag is cleared before the thread is aborted, so the next run starts with it
                ' False.
                If cansel Then
                    cansel = False
                    isStart = False
                    t.Abort()
                    Application.DoEvents()
                    RaiseEvent Message("データ取り込みがキャンセルされました。")
                    Exit Do
                End If
            Loop

            ' Only a run that reached the end of DataGet reports completion.
            If Done AndAlso isCompleted Then
                ' Counts the stored shipping groups, ignoring empty entries. For example,
                ' "A<tab>B<tab>" gives 2 and the suffix "(配送グループ2件)". An empty list adds no
                ' suffix.
                Dim arShipGroupList = Parameters.ShipGroup.Split(New Char() {ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim messageShipGroup As String = ""
                If arShipGroupList.Length > 0 Then
                    messageShipGroup = "(配送グループ" & arShipGroupList.Length.ToString & "件)"
                End If
                RaiseEvent Message("データ取り込みが完了しました。" & messageShipGroup)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            ' Also runs after a normal finish, when the worker has already ended.
            t.Abort()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            btnExec.Enabled = True
            btnQuit.Enabled = True
            isStart = False
        End Try
    End Sub

    ''' <summary>
    ''' Reset on each start and set only in DataGet's Finally block.
    ''' </summary>
    Dim Done As Boolean         '無名処理終了時にTrue
    Dim isCompleted As Boolean

    Private t As System.Threading.Thread

    ''' <summary>
    ''' Fills a Goods object from one report row. The title keeps whichever is longer, the existing
    ''' title or the report name, and a Nothing title always takes the report name.
    ''' </summary>
    Private Sub setSyosaiImportReport(ByVal GD As Goods, ByVal SR As SyosaiImportReport)
        REM ゴーストタイトル対応
        If Not GD.Title Is Nothing AndAlso GD.Title.Length < SR.SyohinMei.Length Then
            GD.Title = SR.SyohinMei
        ElseIf GD.Title Is Nothing Then
            GD.Title = SR.SyohinMei
        End If
        REM ゴーストタイトル対応 ここまで
        GD.ExhibitId = SR.SyuppinId
        GD.SKU = SR.SKU
        GD.CurrentPrice = SR.Kakaku
        GD.ExhibitDate = SR.Syuppinbi
        GD.ProductIdType = SR.SyohinIDType
        GD.Comment = SR.Comment
        GD.Condition = SR.Condition
        GD.OverSeaShip = SR.KokugaiHassou

        REM 2010/01/17 商品IDセットを修正
        GD.ProductId = SR.SyohinID

        REM 数量の設定
        If IsNumeric(SR.Suryo) Then GD.Quantity = CInt(SR.Suryo)   '2012/01/19

        REM 支払い方法の設定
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
        ' The group name is stored untrimmed, and only when present.
        If SR.ShipGroup <> "" Then
            GD.addYobi("ShipGroup", SR.ShipGroup)
        End If

        ' Channels other than these two leave Media unchanged.
        If SR.FullfilmentChannel = "AMAZON_JP" Then
            GD.Media = "FBA"
        ElseIf SR.FullfilmentChannel = "DEFAULT" Then
            GD.Media = ""
        End If

        ' A 13-character ID under type 1 is looked up through GoodsInfo.getASIN. For any other
        ' type, a 10-character ID is just relabelled as type 1 with no lookup, and other lengths
        ' are looked up. A lookup replaces only ProductId. If it throws, the original ID is kept,
        ' the error is logged and isNoDataGet is set.
        If GD.ProductIdType = 1 Then                     'ASIN
            If GD.ProductId.Trim.Length = 13 Then       'JANコード
                REM 2012/10/20
                Try
                    GD.ProductId = GoodsInfo.getASIN(GD.ProductId.Trim)
                Catch ex As Exception
                    REM データが取得出来ないよう
                    isNoDataGet = True
                    UtilSymeren.ErrorLog(ex.Message, False)
                End Try
            End If
        Else                                            'JANコード
            If GD.ProductId.Trim.Length = 10 Then       'ASIN
                GD.ProductIdType = 1
            Else                                        'JANコード
                REM MWSでデータを参照
                Try
                    GD.ProductId = GoodsInfo.getASIN(GD.ProductId.Trim)
                Catch ex As Exception
                    REM データが取得出来ないよう
                    isNoDataGet = True
                    UtilSymeren.ErrorLog(ex.Message, False)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps each header cell, English or Japanese label, to a fixed key with its zero-based column
    ''' position. Blank cells and unknown labels still move the position forward. Hashtable.Add
    ''' throws on a key added twice, so a header with both "コメント" and "コンディション説明" fails, and DataGet
    ''' reports that as an import error.
    ''' </summary>
    Private Sub set_htSSR(ByVal strHead As String)
        REM 即納セドラ読み込み用ヘッダーのチェック
        Dim i As Integer = 0
        ' htSSR is Shared and reused across runs, so entries from an earlier header must not
        ' remain.
        htSSR.Clear()
        For Each str As String In strHead.Split(ControlChars.Tab)
            Select Case str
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
                    ' The same column index is also registered under a second key.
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
                    ' Unknown columns are reported through the Message event and otherwise
                    ' ignored.
                    RaiseEvent Message("S:出品詳細レポートに読み取りできない項目「" & str & "」がありました。")
            End Select
            i = i + 1
        Next
    End Sub

    Private Sub frmFBADataImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        REM フォーム初期化
        txtResult.Text = ""
    End Sub

    ''' <summary>MWSリクエストレポート</summary>
    ''' <param name="FilePath">出力先</param>
    ''' <param name="FileName">出力するファイル名</param>
    ''' <param name="FileID">出力するID</param>
    ''' <param name="ErrorMsg">エラーメッセージ</param>
    ''' <remarks></remarks>
    Private Sub GetReport(ByVal FilePath As String,
                          ByVal FileName As String,
                          ByVal FileID As String,
                          ByRef ErrorMsg As String)

        ' Requests a listings report covering a fixed start date through today and downloads it to
        ' FilePath. The inner Catch turns every failure into a non-empty ErrorMsg, which is how
        ' DataGet finds out about it. The outer Catch shows any other error in a message box but
        ' rethrows ThreadAbortException so cancellation still reaches DataGet.
        Try

            REM 期間
            Dim startDate As DateTime = #1/1/2000#
            ' Today goes through its short date string and back to a Date. This conversion depends
            ' on the clock format that DataGet checks first.
            Dim endDate As Date = Today.ToShortDateString

            If Not IsDate(startDate) Then
                Throw New ApplicationException("開始日がおかしいです。")
            End If
            If Not IsDate(endDate) Then
                Throw New ApplicationException("終了日がおかしいです。")
            End If

            Application.DoEvents()

            REM 2011/08/16
            Dim sellerID As String = UtilSymeren.SellerID
            Application.DoEvents()

            Try
                REM レポート取得 
                Dim reportID As String = GetMWSReportID(FileID, startDate, endDate)
                ' Only a numeric report ID leads to a download. Nothing or a non-numeric value
                ' throws into the inner Catch, which sets the generic ErrorMsg.
                If reportID IsNot Nothing AndAlso IsNumeric(reportID) Then
                    REM 商品詳細レポート(N)
                    setCtrl(FileName + "　ダウンロード開始" + vbCrLf + vbCrLf + txtResult.Text, txtResult)
                    CreateFileMwsReport(reportID, FilePath)
                Else
                    Throw New ApplicationException("レポートＩＤ取得できず" + sellerID)
                End If

                REM レポートフォルダがない場合は作成する
                If Not My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\Report") Then
                    My.Computer.FileSystem.CreateDirectory(My.Application.Info.DirectoryPath & "\Report")
                End If
            Catch ex As Exception

                ' The exception text is matched in order and the first match chooses the message.
                ' Every branch leaves ErrorMsg non-empty.
                If ex.Message.Contains("Access to Reports.RequestReport is denied") Then
                    ErrorMsg = "アマゾンのMWSまたはSP-APIから接続を拒否されました。MWS、SP-API設定をご確認ください。"
                    setCtrl(ErrorMsg + vbCrLf + vbCrLf + txtResult.Text, txtResult)
                ElseIf ex.Message.Contains("Access denied") Then
                    ErrorMsg = "小口なので、アマゾンのMWSから接続を拒否されました。大口に変更してください。"
                    setCtrl(ErrorMsg + vbCrLf + vbCrLf + txtResult.Text, txtResult)
                ElseIf ex.Message.Contains("OutOfMemory") Then
                    ErrorMsg = "アマゾンで管理している商品点数に対してパソコンのメモリが足りず処理できません。" + vbCrLf + "パソコンを再起動してから再実行するか、" + vbCrLf + "エクセルファイルの取り込み機能などを使い、" + vbCrLf + "販売済みの不要なSKUを削除してください。"
                    setCtrl(ErrorMsg + vbCrLf + vbCrLf + txtResult.Text, txtResult)
                    UtilSymeren.ErrorLog(ex.ToString, False)
                Else
                    ErrorMsg = "レポートをダウンロード出来ませんでした。MWS登録設定、SP-API設定やセラーセントラルで出品している事をご確認ください。"
                    ' In this branch the full exception text goes to the result box, while
                    ' ErrorMsg holds the general advice.
                    setCtrl(ex.ToString + vbCrLf + vbCrLf + txtResult.Text, txtResult)
                    UtilSymeren.ErrorLog(ex.ToString, False)
                End If
                UtilSymeren.ErrorLog("frmFBADataImport#GetReport() " + ex.Message, True)
            End Try

            ' Runs after a handled failure as well. DataGet decides success from ErrorMsg and the
            ' file's existence, not from this line.
            setCtrl(FileName + "　ダウンロード完了" + vbCrLf + txtResult.Text, txtResult)
        Catch ex As Exception
            If TypeOf ex Is System.Threading.ThreadAbortException Then
                Throw ex
            End If
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>MWSレポートＩＤ取得</summary>
    ''' <param name="reportType">MWS出品詳細レポートのタイプ</param>
    ''' <returns>レポートＩＤ</returns>
    ''' <remarks></remarks>
    Private Function GetMWSReportID(ByVal reportType As String,
                                    ByVal startDate As DateTime,
                                    ByVal endDate As DateTime) As String
        ' The remote call returns "status,id". For example, "DONE,12345" gives status DONE and ID
        ' 12345. The status vocabulary depends on SpApiOAuthFlag, and the status is only reported
        ' on screen. The ID is returned whatever the status. A string without a comma fails at
        ' index 1 and is wrapped below.
        Try
            setCtrl("・・処理中・・（レポートの生成確認）" + vbCrLf + vbCrLf + txtResult.Text, txtResult)

            Dim statusCodeAndId As String = UtilAzure.ExcuteGetReportStatusIdMwsApi(reportType, startDate, endDate)

            Dim isNoDataCode = statusCodeAndId.Split(",")(0)
            Dim reportId = statusCodeAndId.Split(",")(1)

            Application.DoEvents()
            If UtilSymeren.SpApiOAuthFlag Then
                If isNoDataCode.Equals("FATAL") Then
                    setCtrl("エラーによりレポートの作成が中止されました。" + vbCrLf + txtResult.Text, txtResult)
                    Application.DoEvents()
                ElseIf isNoDataCode.Equals("CANCELLED") Then
                    setCtrl("アマゾンでレポートの作成がキャンセルされました。" + vbCrLf + txtResult.Text, txtResult)
                    Application.DoEvents()
                ElseIf isNoDataCode.Equals("DONE") Then
                    setCtrl("アマゾンでレポートの作成が終了しました。" + vbCrLf + txtResult.Text, txtResult)
                    Application.DoEvents()
                End If
            Else
                If isNoDataCode.Equals("_DONE_NO_DATA_") Then
                    setCtrl("アマゾンでレポートがありませんでした。" + vbCrLf + txtResult.Text, txtResult)
                    Application.DoEvents()
                ElseIf isNoDataCode.Equals("_CANCELLED_") Then
                    setCtrl("アマゾンでレポートの作成がキャンセルされました。" + vbCrLf + txtResult.Text, txtResult)
                    Application.DoEvents()
                ElseIf isNoDataCode.Equals("_DONE_") Then
                    setCtrl("アマゾンでレポートの作成が終了しました。" + vbCrLf + txtResult.Text, txtResult)
                    Application.DoEvents()
                End If
            End If
            Return reportId

        Catch ex As Exception
            ' An abort is rethrown as it is so cancellation is not hidden. Any other error is
            ' wrapped in an ApplicationException with the original as its inner exception.
            If TypeOf ex Is Threading.ThreadAbortException Then
                Throw ex
            End If
            Throw New ApplicationException("レポート生成確認中エラー", ex)
        End Try
    End Function

    ''' <summary>MWSレポート生成</summary>
    ''' <param name="reportID">生成するレポートのId</param>
    ''' <param name="filePath">出力先ファイルパス</param>
    ''' <remarks></remarks>
    Private Sub CreateFileMwsReport(ByVal reportID As String,
                                    ByVal filePath As String)

        ' SpApiOAuthFlag chooses which download call to use. FileMode.Create overwrites an
        ' existing file, and both streams are disposed even if the copy throws.
        If UtilSymeren.SpApiOAuthFlag Then
            Using reportStream As Stream = UtilAzure.ExcuteSpApiGetReport(reportID)
                Using fs As New FileStream(filePath, FileMode.Create, FileAccess.Write)
                    reportStream.CopyTo(fs)
                End Using
            End Using
        Else
            Using reportStream As Stream = UtilAzure.ExcuteGetReportMwsApi(reportID)
                Using fs As New FileStream(filePath, FileMode.Create, FileAccess.Write)
                    reportStream.CopyTo(fs)
                End Using
            End Using
        End If

    End Sub

    Private Sub btnCansel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCansel.Click
        Try
            ' Only raises the flags. btnExec_Click notices within about 100 ms and aborts the
            ' worker.
            cansel = True
            isStart = False
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

#End Region

    Public Shared SyosaiImportReportVer As String

End Class
End Namespace
