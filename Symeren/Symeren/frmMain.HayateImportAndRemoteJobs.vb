Option Explicit On
Option Strict Off

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Threading.Thread

Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "非同期処理関連"
#End Region

#Region "メンバー変数"

#End Region

#Region "疾風からの取り込み"
    '疾風からの取り込み
    Private Sub 疾風からの取り込みToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 疾風からの取り込みToolStripMenuItem.Click
        ' The import runs in three phases: parse every non-blank line of the chosen file into one
        ' of three lists, then refuse the whole import if any row lacks a SKU or clashes with
        ' goods, and only then insert. Any exception from parsing or the database jumps to the
        ' outer Catch and ends the import.
        Try
            Dim StrBuff As String
            Dim strFileName As String
            Dim strTitle As String
            Dim strItemNote As String
            Dim strSKU As String
            Dim strUpdateSql As String
            Dim DataArray() As String
            Dim QuatetiaFileBodyLine As QuatetiaFileNaiyo
            Dim objFs As IO.StreamReader
            Dim SKUGaNaiList As String
            Dim SKUdoubleList As String
            Dim List As List(Of String)
            Dim l_Find As List(Of QuatetiaFileNaiyo)
            Dim l_Touroku As List(Of QuatetiaFileNaiyo)
            Dim FindTarget As QuatetiaFileNaiyo

            '疾風ファイルの選択
            strFileName = LoadFileName()
            '　デスクトップから疾風テキストファイルを選択する
            If strFileName = "" Then
                ' Cancelling the dialog makes LoadFileName return "", so the import stops here
                ' before any file is opened.
                MessageBox.Show("ファイル名が入力されていません。処理を中止します。", "確認メッセージ",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End If

            ' Although the dialog filter shows .xls names, the file is decoded as Shift-JIS text
            ' and read line by line as tab-separated data.
            objFs = New IO.StreamReader(strFileName, System.Text.Encoding.GetEncoding("shift-jis"))
            ' The inner Try/Finally closes the reader even when a line fails in the
            ' QuatetiaFileNaiyo constructor. That exception then reaches the outer Catch before
            ' any insert has run, because inserts only start after the loop.
            Try
            List = New List(Of String)
            l_Find = New List(Of QuatetiaFileNaiyo)

            Dim No As Integer = 0
            l_Touroku = New List(Of QuatetiaFileNaiyo)
            While True
                ' ReadLine returns Nothing at end of file, which ends the loop. Lines that are
                ' empty or only whitespace are skipped without being parsed.
                StrBuff = objFs.ReadLine
                'ファイルに何か入っている時
                If StrBuff Is Nothing Then Exit While
                If StrBuff.Trim <> "" Then
                    ' Split keeps empty fields, so a line with 20 tab-separated columns gives 20
                    ' elements even when some are blank. Fewer than 20 makes the constructor
                    ' throw.
                    DataArray = StrBuff.Split(vbTab) 'タブで切り分け
                    QuatetiaFileBodyLine = New QuatetiaFileNaiyo(DataArray) 'クラスに、データを格納
                    No += 1
                    ' An empty SKU column sends the row to l_Find, and any entry there blocks the
                    ' whole import below.
                    If QuatetiaFileBodyLine.SKU.Length < 1 Then 'SKUが、マスタシートに、登録していない場合
                        l_Find.Add(QuatetiaFileBodyLine)
                    Else
                        'アマゾンの商品で、SKUがなく、疾風には、SKUが表示されている商品の場合
                        If isDoubleSKU(QuatetiaFileBodyLine.SKU) Then
                            List.Add(QuatetiaFileBodyLine.SKU)
                        Else
                            l_Touroku.Add(QuatetiaFileBodyLine)
                        End If
                    End If
                End If
            End While
            Finally
                objFs.Close()
            End Try
            'SKUがないとエラー
            If l_Find.Count > 0 Then
                For Each FindTarget In l_Find
                    ' Each line holds the title, a tab and the product id. SKUGaNaiList starts as
                    ' Nothing, which concatenation treats as an empty string.
                    SKUGaNaiList = SKUGaNaiList + FindTarget.Title & vbTab & FindTarget.ProductId & vbCrLf
                Next
                MsgBox("ＳＫＵのない商品が存在します。ＳＫＵのない商品のリストを、デスクトップに「SKUなしリスト.txt」として書き出しますので、" & vbCrLf &
                       "このファイルを参考にして、ＳＫＵのない商品をアマゾンから削除してください。削除した商品は、ＳＫＵを付けてアマゾンから再出品してください。")

                ' Append False overwrites any earlier list file on the desktop. The Exit Sub that
                ' follows leaves goods untouched.
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop & "\SKUなしリスト.txt", SKUGaNaiList, False)
                Exit Sub
            End If
            'SKUの重複があるとエラー
            If List.Count > 0 Then
                ' VB names are case-insensitive, so strbuff is the same variable as StrBuff and is
                ' reused here as the loop variable.
                For Each strbuff In List
                    SKUdoubleList = SKUdoubleList + strbuff & vbCrLf
                Next
                MsgBox("ＳＫＵの重複が存在します。重複するＳＫＵを、デスクトップに「重複SKU.txt」として書き出しますので、" & vbCrLf &
                       "このファイルを参考にして、重複するＳＫＵ商品を、疾風連動ファイルから削除して、再度、「疾風からの取り込み」を行ってください。" & vbCrLf &
                       "削除した商品は、アマゾンでも確認して、アマゾンに登録されていれば、アマゾンからも削除してください。")
                ' As with the missing-SKU list, the file is overwritten and no row is inserted.
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.Desktop & "\重複SKU.txt", SKUdoubleList, False)
                Exit Sub
            End If

            ' cnt counts the rows passed to WriteDB and is the number shown to the user at the
            ' end.
            Dim cnt As Integer = 0
            For Each row As QuatetiaFileNaiyo In l_Touroku
                If row Is Nothing Then Exit For
                'タイトルは１００文字までにする
                strTitle = row.Title
                ' Titles longer than 100 characters keep their first 100. For example, a
                ' 130-character title becomes 100. The cut happens before quotes are doubled, so
                ' the escaped text can exceed 100.
                If Len(strTitle) > 100 Then strTitle = strTitle.Substring(0, 100)
                '文字列中のシングルクォートを２つ重ねる
                strTitle = Replace(strTitle, "'", "''", 1, -1, CompareMethod.Text)

                ' Single quotes are doubled in every text field so each value stays inside its SQL
                ' string literal.
                strItemNote = Replace(row.ItemNote, "'", "''", 1, -1, CompareMethod.Text)
                strSKU = Replace(row.SKU, "'", "''", 1, -1, CompareMethod.Text)

                ' Rows whose Media is "FBA" are stored with Quantity 0 whatever the file said.
                If row.Media = "FBA" Then
                    row.Quantity = 0
                End If

                ' INSERT文の作成
                strUpdateSql = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
                ' The column order here must match the order of the values appended below: 20
                ' columns for 20 fields.
                strUpdateSql += "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
                strUpdateSql += "[Product-id-type],[NotPriceChange],[PriceUpDate],[LowPrice],[HighPrice],[Yobi],[Quantity],[Media])"

                ' With Option Strict Off, the DateTime fields are turned into text implicitly, so
                ' the stored text follows the current culture's date format.
                strUpdateSql += " Values ('" & strTitle & "','" & strSKU & "','" & Replace(row.ExhibitDate, "'", "''") & "',"
                ' Numeric fields are appended without quotes.
                strUpdateSql += row.PurchasePrice & "," & row.CurrentPrice & "," & row.ExhibitPrice & ","
                strUpdateSql += row.ExhibitRanking & "," & row.CurrentRanking & "," & row.ItemCondition & ",'"
                strUpdateSql += strItemNote & "','" & Replace(row.ProductId, "'", "''") & "'," & row.WillShipInternationally & ","
                ' The Boolean NotPriceChange is concatenated as the text True or False.
                strUpdateSql += row.ProductIdType & "," & row.NotPriceChange & ",'" & Replace(row.PriceUpDate, "'", "''") & "',"
                strUpdateSql += row.LowPrice & "," & row.HighPrice & ",'"
                strUpdateSql += Replace(row.Yobi, "'", "''") & "'," & row.Quantity & ",'" & Replace(row.Media, "'", "''") & "')"

                ' Each row is inserted by its own WriteDB call, one statement per row.
                WriteDB(strUpdateSql)
                cnt += 1
            Next

            Dim result As String = cnt.ToString & "件のデータを読み込みました。"
            ' The count is sent to RecieveMessage with an "S:" prefix before the message box shows
            ' it.
            RecieveMessage("S:疾風取り込み実行 " & cnt.ToString & "件")
            MsgBox(result)

        Catch ex As Exception
            ' Errors are reported with the current method's name, and the sub then ends.
            ErrorHandler.ProcessError(ex, _errorShowString, "" & MethodBase.GetCurrentMethod().Name & " エラー発生")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shows an open dialog filtered to QuatetiaEntry*.xls and starting on the desktop. It returns
    ''' the full path, or "" when the user does not press OK. RestoreDirectory puts the process's
    ''' current directory back after the dialog closes.
    ''' </summary>
    Private Function LoadFileName() As String

        Dim FileSelect As OpenFileDialog
        Dim FileName As String

        FileSelect = New OpenFileDialog
        '　フィルタ、タイトル設定
        FileSelect.Filter = "疾風ファイル(QuatetiaEntry*.xls)|QuatetiaEntry*.xls"
        FileSelect.FilterIndex = 1
        FileSelect.RestoreDirectory = True
        FileSelect.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop

        'ファイル選択用のダイアログを表示
        If FileSelect.ShowDialog() = DialogResult.OK Then
            FileName = FileSelect.FileName
        Else
            FileName = ""
        End If
        ' Assigning to the function name sets the return value.
        LoadFileName = FileName

        FileSelect = Nothing

    End Function

    ''' <summary>
    ''' Returns True when any goods row with this SKU is FBA or has a Quantity above 0. For example,
    ''' a single row with isFBA False and Quantity 0 gives False, so that SKU can be imported again.
    ''' A row with isFBA False and Quantity 3 gives True.
    ''' </summary>
    Private Function isDoubleSKU(strTmpSKUNo As String) As Boolean
        Dim ds As DataSet
        Dim row As DataRow
        Dim goodsItem As Goods

        isDoubleSKU = False

        ' Quotes are doubled so the SKU cannot end the SQL literal early.
        strTmpSKUNo = Replace(strTmpSKUNo, "'", "''", 1, -1, CompareMethod.Text)

        ' SELECT文の作成
        ds = ReadDB("Select * From goods where SKU = '" & strTmpSKUNo & "'", "goods")

        ' A Nothing result from ReadDB is treated as no match, so the function returns False.
        If ds IsNot Nothing Then
            For Each row In ds.Tables(0).Rows
                goodsItem = New Goods(row)
                If goodsItem IsNot Nothing Then
                    If goodsItem.isFBA Then
                        isDoubleSKU = True
                    ElseIf Not goodsItem.isFBA Then
                        'アドミンからではなくアマゾンから商品の取り込みでは、マスタに，
                        'FBAで登録している商品は取り込みをしないようにする
                        'FBA以外でも、在庫がない場合は、取り込みしないようにする
                        If goodsItem.Quantity > 0 Then
                            isDoubleSKU = True
                        End If
                    End If
                End If
            Next
        End If
    End Function
#End Region

    ''' <summary>
    ''' After a remote job, this tick switches the timer to a one-minute interval for a while. It
    ''' also shows notices and version prompts on every fifth tick, checks the start program version
    ''' once, enforces the trial end date and can start a database upload. Control updates go
    ''' through setCtrl, which runs them through Invoke.
    ''' </summary>
    Private Sub TenMinuteTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles TenMinuteTimer.Elapsed
        Try
            Dim Turuo As Boolean = False
            ' GetRemote runs only when a remote session id is set, and before RemoteProgram is
            ' read below.
            If RemoteSessionID > 0 Then
                GetRemote()
            End If
            If RemoteProgram <> "" Then
                ' An empty RemoteProgram and "SESSION NG" both skip the remote jobs.
                If RemoteProgram <> "SESSION NG" Then
                    ' TenMinuteTimer carries Handles, so assigning a new Timer moves this handler
                    ' onto the new instance. The 10-minute timer created here is never enabled; it
                    ' is disposed again further down.
                    TenMinuteTimer.Dispose()
                    TenMinuteTimer = New Timers.Timer(1000 * 60 * 10)
                    ' Contains is used, so one RemoteProgram string can start both the price
                    ' change and the exhibit in the same tick.
                    If RemoteProgram.Contains("PRICECHANGE") Then
                        RemotePriceChg(sender, e)
                    End If
                    If RemoteProgram.Contains("EXHIBIT") Then
                        ' The exhibit job starts only when no SelvotroSyuppinFrm is open.
                        If SelvotroSyuppinFrm Is Nothing Then '小口出品フォームがないときは
                            RemoteExhibit(sender, e)
                        End If
                    End If
                    TenMinuteTimer.Dispose()
                    ' 1000 * 60 ms is one minute. TurboEndTime is moved to 20 minutes from now
                    ' only when it has already passed, so the one-minute interval lasts at least
                    ' until then.
                    TenMinuteTimer = New Timers.Timer(1000 * 60)
                    TenMinuteTimer.Enabled = True
                    If TurboEndTime < Now Then
                        TurboEndTime = Now.AddMinutes(20)
                    End If
                End If
            End If
            ' Once TurboEndTime has passed, the interval goes back to 600,000 ms (10 minutes) and
            ' TurboEndTime moves 30 days ahead. After that, a later remote job leaves TurboEndTime
            ' as it is, because it is no longer in the past.
            If TurboEndTime < Now Then
                TenMinuteTimer.Dispose()
                TenMinuteTimer = New Timers.Timer(1000 * 60 * 10)
                TenMinuteTimer.Enabled = True
                TurboEndTime = Now.AddDays(30)
            End If
            ' VerUpViewCount is incremented only after this check, so the checks run on ticks
            ' where the count is 0, 5, 10 and so on, including the first tick.
            If (VerUpViewCount Mod 5 = 0 OrElse
                    Turuo = True) Then
                ' getNewVersion returns "" when the download fails or no matching line is found.
                Dim NewVersion As String = getNewVersion()
                Dim strmes As String
                strmes = GetPassMes()
                ' The notice text goes to RecieveMessage after a fixed prefix and a "|" separator.
                RecieveMessage("せど楽からのお知らせ|" & strmes)
                ' A non-empty notice shows lblVerUp with a prompt; an empty one clears the label
                ' and hides it.
                If strmes <> "" Then
                    setCtrl("左側中段にせど楽からのお知らせが表示されております。" & vbCrLf &
                            "メッセージをご確認の上でご対応願います。", lblVerUp)
                    setCtrl(True, lblVerUp)
                Else
                    setCtrl("", lblVerUp)
                    setCtrl(False, lblVerUp)
                End If
                ' The version prompt needs three things: a different version, a passing
                ' VersionupTargetIdCheck and a non-empty NewVersion. It writes to the same
                ' lblVerUp, replacing any notice prompt set above.
                If Parameters.Version <> NewVersion Then
                    '新しいバージョンがあることを知らせる
                    If VersionupTargetIdCheck() Then
                        If NewVersion <> "" Then
                            Me.setCtrl("新しいバージョンが見つかりました。;せど楽を再起動して最新バージョンにしましょう。".Replace(";", vbCrLf), lblVerUp)
                            Me.setCtrl(True, lblVerUp)
                            isNewVersion = True
                        End If
                    End If
                End If
            End If

            VerUpViewCount += 1
            ' isStpgVu is set before the check runs, so later ticks skip this block even when
            ' newver comes back empty.
            If Not isStpgVu Then
                '最初の一回のみ実行
                isStpgVu = True
                Dim newver As String = getStartPGNewVersion()
                Dim curver As String = Parameters.StartPGVersion
                If newver <> "" Then
                    ' When the start program version differs, the update runs and newver is then
                    ' recorded in Parameters. setVersionRam runs whenever newver is non-empty.
                    If newver <> curver Then
                        SetStartPGInfo()
                        StartVersionUp()
                        Parameters.StartPGVersion = newver
                    End If
                    setVersionRam()
                End If
            End If
            If Not isKeiyaku Then
                ' Days is negative only when SiyouKigen is before today. For example, yesterday
                ' gives -1 and the program ends, while today gives 0 and it continues. End stops
                ' the process after the system-modal box is closed.
                If SiyouKigen.Subtract(Now.Date).Days < 0 Then
                    RaiseEvent Message("使用期限を過ぎたので終了します。")
                    'カウントダウンタイマーを停止
                    TenMinuteTimer.Enabled = False
                    MsgBox("お試し期限を過ぎたので終了します。" & vbCrLf &
                           vbCrLf &
                           "もし、お試し期間中に契約をした場合は" & vbCrLf &
                           "期限が延長されていますので、" & vbCrLf &
                           "終了後に再度起動してください。", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "警告メッセージ")
                    End
                End If
            End If
            '設定で許可された場合、データベースをアップロードする。
            Dim sql As String = "SELECT * FROM Password WHERE PasswordID='" & Replace(CStr(Parameters.PasswordID), "'", "''") & "'"
            Dim TableName As String = "Password"
            Dim ds As DataSet
            ds = ReadDBRam(sql, TableName)
            '設定で許可された場合、データベースをアップロードする。
            If ds IsNot Nothing Then
                If ds.Tables(TableName).Rows.Count > 0 Then
                    ' DBNull is checked first, because comparing DBNull with True would throw.
                    If Not IsDBNull(ds.Tables(TableName).Rows(0).Item("isSendDatabase")) Then
                        If ds.Tables(TableName).Rows(0).Item("isSendDatabase") = True Then
                            Dim th As Thread
                            ' A thread's Name can be set only once, which is why it is assigned
                            ' only while still Nothing.
                            If CurrentThread.Name Is Nothing Then
                                CurrentThread.Name = "メインスレッド"
                            End If
                            ' A new upload thread starts on each tick where isSendDatabase is
                            ' True.
                            th = New Thread(AddressOf DB_Upload_BY)
                            th.Name = "バックスレッド"
                            th.Start()
                        End If
                    End If
                End If
            End If
        Catch ex As System.Threading.ThreadAbortException
            ' A ThreadAbortException ends the tick quietly, without an error report.
            Exit Sub
        Catch ex As Exception
            ErrorHandler.ProcessError(ex, String.Empty, "" & MethodBase.GetCurrentMethod().Name & " エラー発生")
            Exit Sub
        End Try

    End Sub

#Region "非同期処理用"
    Private Sub RemotePriceChg(sender As Object, e As Timers.ElapsedEventArgs)

        Try
            ' A price change thread starts only when PriceChgFrm is Nothing. The thread then runs
            ' the button handler on the UI thread through Invoke.
            If PriceChgFrm Is Nothing Then
                Dim th As Thread
                If CurrentThread.Name Is Nothing Then
                    CurrentThread.Name = "メインスレッド"
                End If
                th = New Thread(AddressOf ChangPriceOnClick)
                th.Name = "サブスレッド"
                th.Start()
                Exit Sub
            End If
        Catch ex As Exception
            ErrorHandler.ProcessError(ex, String.Empty, "" & MethodBase.GetCurrentMethod().Name & " エラー発生")
            Exit Sub
        End Try
    End Sub

    Private Sub RemoteExhibit(sender As Object, e As Timers.ElapsedEventArgs)

        Try
            ' A thread is started with no form check; TenMinuteTimer_Elapsed checks
            ' SelvotroSyuppinFrm before calling this method.
            Dim th As Thread
            If CurrentThread.Name Is Nothing Then
                CurrentThread.Name = "メインスレッド"
            End If
            th = New Thread(AddressOf DataGetOnClick)
            th.Name = "サブスレッド"
            th.Start()
            Exit Sub
        Catch ex As Exception
            ErrorHandler.ProcessError(ex, String.Empty, "" & MethodBase.GetCurrentMethod().Name & " エラー発生")
            Exit Sub
        End Try
    End Sub
    '価格改定処理
    Private Sub ChangPriceOnClick()
        'Frmをダイアログとして扱わないようにする。
        Dim result As Integer
        ' The thread name is passed to the main function, which does not read it.
        Dim str As String = CurrentThread.Name

        Dim ret As Object

        Dim CallBuckDelegate As New ChangPriceOnClickDelegate(AddressOf Me.ChangPriceOnClickMain)
        ' Invoke blocks this worker until the handler finishes on the UI thread. The returned
        ' Object is always 1.
        ret = Me.Invoke(CallBuckDelegate, str)
        result = ret
    End Sub

    Private Function ChangPriceOnClickMain(ByVal str As String) As Integer
        ' The button's click handler is called directly, with a fresh sender and empty event args.
        btnChangPrice_Click(New Object, New EventArgs)
        Return 1
    End Function

    Private Sub DataGetOnClick()
        'Frmをダイアログとして扱わないようにする。
        Dim result As Integer
        Dim str As String = CurrentThread.Name

        Dim ret As Object

        Dim CallBuckDelegate As New DataGetOnClickDelegate(AddressOf Me.DataGetOnClickMain)
        ret = Me.Invoke(CallBuckDelegate, str)
        result = ret
    End Sub

    Private Function DataGetOnClickMain(ByVal str As String) As Integer
        If SelvotroSyuppinFrm IsNot Nothing Then
            ' Any open SelvotroSyuppinFrm is closed before the exhibit handler runs.
            SelvotroSyuppinFrm.Close()
        End If
        btnQuatetiaSyuppin_Click(New Object, New EventArgs)
        Return 1
    End Function

#End Region

    Private Sub せど楽サーバーにデータベースアップロードToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles せど楽サーバーにデータベースアップロードToolStripMenuItem.Click
        ' The upload is started with the argument 0.
        DB_UP(0)
    End Sub

    Private Sub エクセルファイルからの更新ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles エクセルファイルからの更新ToolStripMenuItem.Click
        Dim newFrm As frmExcelUpload
        ' The form is shown modeless, and each click opens a new instance.
        newFrm = New frmExcelUpload
        newFrm.Show()
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim SourceObject As ContextMenuStrip
        SourceObject = CType(sender, ContextMenuStrip)
        Dim targetCtrl As Control = SourceObject.SourceControl
        Dim targetCtrlName As String
        targetCtrlName = targetCtrl.Name
        ' Only btnQuatetiaSyuppin sets UrlYouTube. Other controls leave the previous value in
        ' place, and the menu item below opens that value.
        Select Case targetCtrlName
            Case "btnQuatetiaSyuppin"
                UrlYouTube = "https://www.youtube.com/watch?feature=player_embedded&v=b_FPMIuPaDY"
            Case Else

        End Select
    End Sub
    Private Sub 動画説明を見るにはココをクリックToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 動画説明を見るにはココをクリックToolStripMenuItem.Click
        System.Diagnostics.Process.Start(UrlYouTube)
    End Sub

    ''' <summary>
    ''' Downloads a version list to TempVersion beside the executable, reads it, deletes it and
    ''' returns the value from the "key: value" line whose key matches SystemName. For example, with
    ''' SymerenTurbo2016 the line "Symeren2016 : abc" gives "abc". The result is "" on download
    ''' failure or when no line matches.
    ''' </summary>
    Private Function getNewVersion() As String
        Dim TempVer As String
        Dim Line() As String
        Dim NewVersion As String
        TempVer = ""
        Try
            Dim wc As New System.Net.WebClient
            Dim TempFilePath As String = My.Application.Info.DirectoryPath + "\TempVersion"
            ' Any old TempVersion file is removed first so a stale copy cannot be read.
            If File.Exists(TempFilePath) Then
                File.Delete(TempFilePath)
            End If
            wc.DownloadFile(UtilAzure.VendorUrl("https://www.updates.example/version-up/Version.txt"), TempFilePath)
        Catch ex As Exception
            ' On failure, the method waits 100 ms and pumps messages before reporting, then
            ' returns "".
            Sleep(100)
            Application.DoEvents()
            ErrorHandler.ProcessError(ex, String.Empty, "" & MethodBase.GetCurrentMethod().Name & " エラー発生")
            Return ""
        End Try

        TempVer = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath + "\TempVersion", System.Text.Encoding.Default)
        My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath + "\TempVersion", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        If TempVer = "" Then
            getNewVersion = ""
        Else
            ' Lines are split on CR only. A leading LF is removed later by Trim. Split(":") cuts
            ' at every colon and only part 1 is used, so a value that contains a colon is cut
            ' short.
            Line = TempVer.Split(vbCr)
            NewVersion = ""
            For Each l As String In Line
                If l.Split(":").Length > 1 Then
                    Select Case SystemName
                        Case SystemNameEnum.SymerenTurbo
                            If l.Split(":")(0).Trim = "SymerenFBA" Then
                                NewVersion = l.Split(":")(1).Trim
                                Exit For
                            End If
                        Case SystemNameEnum.SymerenTurbo2016
                            If l.Split(":")(0).Trim = "Symeren2016" Then
                                NewVersion = l.Split(":")(1).Trim
                                Exit For
                            End If
                    End Select
                End If
            Next
            getNewVersion = NewVersion
        End If
    End Function

    Private Sub setCtrl(ByVal obj As Object, ByVal Ctrl As Object)
        ' Marshals SetLbl onto the UI thread with Invoke, blocking the caller until it finishes.
        ' The pair of value and control decides the action.
        Dim CallBuckDelegate As New setLabelCallback(AddressOf SetLbl)
        Me.Invoke(CallBuckDelegate, New Object() {obj, Ctrl})
    End Sub

    Private Sub SetLbl(ByVal obj As Object, ByVal Ctrl As Object)
        ' The first matching branch wins, and pairs that match no branch do nothing. A Double sent
        ' to a ProgressBar sets Maximum, while an Integer sets Value, because both branches come
        ' before the generic Control text branches.
        If TypeOf obj Is Double And TypeOf Ctrl Is ProgressBar Then
            CType(Ctrl, ProgressBar).Maximum = CInt(obj)
        ElseIf TypeOf obj Is String And TypeOf Ctrl Is WebBrowser Then
            CType(Ctrl, WebBrowser).Url = New Uri(CStr(obj))
        ElseIf TypeOf obj Is Integer And TypeOf Ctrl Is ProgressBar Then
            CType(Ctrl, ProgressBar).Value = CInt(obj)
        ElseIf obj IsNot Nothing And TypeOf Ctrl Is Label Then
            If TypeOf obj Is String Then
                Ctrl.text = obj
            Else
                CType(Ctrl, Label).Visible = CBool(obj)
            End If
        ElseIf obj Is Nothing And TypeOf Ctrl Is DataColumnCollection Then
            CType(Ctrl, DataColumnCollection).Clear()
        ElseIf obj Is Nothing And TypeOf Ctrl Is DataRowCollection Then
            CType(Ctrl, DataRowCollection).Clear()
        ElseIf obj Is Nothing And TypeOf Ctrl Is DataTableCollection Then
            CType(Ctrl, DataTableCollection).Clear()
        ElseIf TypeOf obj Is System.Windows.Forms.Cursor And TypeOf Ctrl Is Form Then
            CType(Ctrl, Form).Cursor = CType(obj, System.Windows.Forms.Cursor)
        ElseIf TypeOf obj Is String And TypeOf Ctrl Is Form Then
            CType(Ctrl, Form).Text = CStr(obj)
        ElseIf TypeOf obj Is String And TypeOf Ctrl Is Control Then
            Ctrl.Text = obj
        ElseIf TypeOf obj Is Integer And TypeOf Ctrl Is Control Then
            Ctrl.Text = obj
        ElseIf TypeOf obj Is Double And TypeOf Ctrl Is Control Then
            Ctrl.Text = obj
        ElseIf TypeOf obj Is Image And TypeOf Ctrl Is PictureBox Then
            CType(Ctrl, PictureBox).Image = CType(obj, Image)
        ElseIf TypeOf obj Is Color And TypeOf Ctrl Is Control Then
            Ctrl.ForeColor = CType(obj, Color)
        ElseIf obj Is Nothing And TypeOf Ctrl Is TextBox Then
            CType(Ctrl, TextBox).Focus()
        ElseIf TypeOf obj Is Boolean And TypeOf Ctrl Is Button Then
            CType(Ctrl, Button).Enabled = CBool(obj)
        ElseIf TypeOf Ctrl Is System.Windows.Forms.Cursor Then
            ' When the target is a Cursor, the form's own cursor is set from obj.
            Me.Cursor = CType(obj, System.Windows.Forms.Cursor)
        ElseIf TypeOf obj Is DataGridTableStyle And TypeOf Ctrl Is DataGrid Then
            CType(Ctrl, DataGrid).TableStyles.Add(CType(obj, DataGridTableStyle))
        ElseIf TypeOf obj Is DataSet And TypeOf Ctrl Is DataGrid Then
            ' A DataSet is always bound using the member name PriceChangeTable.
            CType(Ctrl, DataGrid).SetDataBinding(obj, "PriceChangeTable")
        ElseIf TypeOf obj Is DataGridColumnStyle And TypeOf Ctrl Is DataGridTableStyle Then
            CType(Ctrl, DataGridTableStyle).GridColumnStyles.Add(CType(obj, DataGridColumnStyle))
        ElseIf TypeOf obj Is DataView And TypeOf Ctrl Is DataGrid Then
            CType(Ctrl, DataGrid).DataSource = obj
        ElseIf obj Is Nothing And TypeOf Ctrl Is GridTableStylesCollection Then
            CType(Ctrl, GridTableStylesCollection).Clear()
        ElseIf TypeOf obj Is Boolean And TypeOf Ctrl Is CheckBox Then
            CType(Ctrl, CheckBox).Checked = CBool(obj)
        End If
    End Sub

    '在庫のある商品の価格をファイルに書き出す
    Public Shared Sub SaveGoodsPrice(ByVal strFileName As String, ByVal FileTime As DateTime)
        ' Writes two files in code page 932, each with a header row. Each goods row with Quantity
        ' above 0 then adds a tab-separated line: its SKU and CurrentPrice to the .txt file, and
        ' its GoodsID and CurrentPrice to the _mk2.txt file.
        Dim ds As DataSet
        Dim swSku As StreamWriter
        Dim swGoodsId As StreamWriter
        Try
            ' Append False overwrites both files if they already exist.
            swSku = New StreamWriter(strFileName & ".txt", False, System.Text.Encoding.GetEncoding(932))
            swGoodsId = New StreamWriter(strFileName & "_mk2.txt", False, System.Text.Encoding.GetEncoding(932))
            swSku.Write("Sku" & vbTab)
            swSku.WriteLine("Price")
            swGoodsId.Write("Goodsid" & vbTab)
            swGoodsId.WriteLine("Price")
            ds = ReadDB("Select goods.* FROM goods WHERE goods.Quantity>0", "goods")
            If ds IsNot Nothing Then
                For Each row As DataRow In ds.Tables(0).Rows
                    Dim goodsItem As New Goods(row)
                    swSku.Write(goodsItem.SKU & vbTab)
                    swSku.WriteLine(goodsItem.CurrentPrice)
                    swGoodsId.Write(goodsItem.GoodsID & vbTab)
                    swGoodsId.WriteLine(goodsItem.CurrentPrice)
                Next
            End If
            swSku.Close()
            swGoodsId.Close()
            ' The creation times are set to FileTime after both writers are closed.
            File.SetCreationTime(strFileName & ".txt", FileTime)
            File.SetCreationTime(strFileName & "_mk2.txt", FileTime)
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
        Catch ex As Exception
            ' On error, both writers are closed, which can leave partly written files behind.
            If swSku IsNot Nothing Then swSku.Close()
            If swGoodsId IsNot Nothing Then swGoodsId.Close()
            ErrorHandler.ProcessError(ex, String.Empty, MethodBase.GetCurrentMethod().Name & " エラー発生")
        End Try
    End Sub

End Class

End Namespace
