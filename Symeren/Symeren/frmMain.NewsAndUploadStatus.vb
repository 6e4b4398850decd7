' Fetches a news feed and writes it into the rich text box txtSymerenTusin, checks the disk serial
' number and seller ID against a Password table or a downloaded file of encrypted lines to set
' SiyouKigen, isKeiyaku and KojinMessage, and polls upload statuses to collect failed upload IDs.
' The constructor starts Timer1, whose 30-minute tick refreshes the news and enqueues
' THREAD_CMD_UPLOADSTATUS on threadQueue. setUploadError merges failures into errorlist and writes
' them back to Parameters.ErrorID as a comma-joined string. It then clears the processing flag
' through SetProcessingFinised on every path that finishes, and reports new failures through the
' Message event and a dialog. frmMain_Load starts the CheckTask thread and the timers and routes
' every Message event to RecieveMessage.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.IO
Imports System.Net.Http.Headers
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.Reflection
Imports Symeren.DataBase

Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private VerUpViewCount As Integer = 1
    ''' <summary>
    ''' Only the outer catch of setSymerenTusin shows this text; failures inside the request block
    ''' are reported with an empty display string.
    ''' </summary>
    Private _errorShowString As String = "せど楽でエラーが発生しました。"
    ''' <summary>
    ''' Upload IDs judged failed, kept across ticks; setUploadError reloads it from
    ''' Parameters.ErrorID when that string is non-empty and writes it back at the end.
    ''' </summary>
    Private errorlist As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Timer1_Tick adds THREAD_CMD_UPLOADSTATUS here each time it fires.
    ''' </summary>
    Private threadQueue As System.Collections.Concurrent.ConcurrentQueue(Of String) = New System.Collections.Concurrent.ConcurrentQueue(Of String)
    Public processingDic As System.Collections.Concurrent.ConcurrentDictionary(Of String, Integer) = New System.Collections.Concurrent.ConcurrentDictionary(Of String, Integer)
    Public lastExecTimeDic As System.Collections.Concurrent.ConcurrentDictionary(Of String, Date) = New System.Collections.Concurrent.ConcurrentDictionary(Of String, Date)
    Public ReadOnly THREAD_CMD_UPLOADSTATUS As String = "UpLoadStatus"
    Public ReadOnly THREAD_CMD_QUIT As String = "QUIT"

    ''' <summary>
    ''' Downloads the feed, keeps up to twelve items, then rebuilds the text box: a bold blue header
    ''' with the channel title and link, then one "month/day: title" line per item, each followed by
    ''' its link.
    ''' </summary>
    Public Sub setSymerenTusin()
        Try
            Dim uriString As String = UtilAzure.VendorUrl("https://info.example/feed/")
            Dim res As WebResponse = Nothing
            Try
                Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(uriString)
                'レスポンスを取得
                res = req.GetResponse()
                Dim strm As System.IO.Stream = res.GetResponseStream()
                Dim sr = New StreamReader(strm, System.Text.Encoding.UTF8)
                Dim rec As String = sr.ReadToEnd()
                '解析する
                Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDataDocument()
                xmlDoc.LoadXml(rec)
                Dim symerenTusinList As List(Of SymerenTusin) = New List(Of SymerenTusin)
                'NewsXMLのitem部を取得しインスタンス化せず値を利用 
                Dim count As Integer = 0
                ' The item is added before the check, so items are taken while count runs 0 to 11:
                ' twelve at most, not ten.
                Dim counLimit As Integer = 10
                Dim channelTitle As String = String.Empty
                Dim channelLink As String = String.Empty

                If xmlDoc.GetElementsByTagName("channel").Count > 0 Then
                    Dim channelNode As XmlElement = xmlDoc.GetElementsByTagName("channel")(0)
                    If channelNode.GetElementsByTagName("title").Count > 0 Then
                        channelTitle = channelNode.GetElementsByTagName("title")(0).InnerText
                    End If
                    If channelNode.GetElementsByTagName("link").Count > 0 Then
                        channelLink = channelNode.GetElementsByTagName("link")(0).InnerText
                    End If
                    ' Matches a year/month/day date with 1–2 digit month and day, such as a 4-2-2
                    ' pattern of 10 characters.
                    Dim dateRegex As Regex = New Regex("\d{4}/\d{1,2}/\d{1,2}", RegexOptions.IgnoreCase)

                    For Each itemNode As XmlElement In channelNode.GetElementsByTagName("item")
                        Dim st As SymerenTusin = New SymerenTusin()

                        If itemNode.GetElementsByTagName("title").Count > 0 Then
                            st.Title = itemNode.GetElementsByTagName("title")(0).InnerText
                            Dim dateMatch As Match = dateRegex.Match(st.Title)
                            If dateMatch.Success Then
                                ' Cuts as many characters from the end as the match is long, so a
                                ' 10-character date that ends the title is removed; a date
                                ' elsewhere still trims the end.
                                st.Title = st.Title.Substring(0, st.Title.Length - dateMatch.Value.Length)
                            End If
                        End If

                        If itemNode.GetElementsByTagName("link").Count > 0 Then
                            st.link = itemNode.GetElementsByTagName("link")(0).InnerText
                        End If
                        If itemNode.GetElementsByTagName("pubDate").Count > 0 Then
                            ' A pubDate that IsDate rejects leaves UpdateDate at its default,
                            ' which then prints as month 1, day 1.
                            If IsDate(itemNode.GetElementsByTagName("pubDate")(0).InnerText) Then
                                st.UpdateDate = CType(itemNode.GetElementsByTagName("pubDate")(0).InnerText, Date)
                            End If
                        End If
                        If itemNode.GetElementsByTagName("dc:creator").Count > 0 Then
                            st.creator = itemNode.GetElementsByTagName("dc:creator")(0).InnerText
                        End If

                        symerenTusinList.Add(st)
                        If count > counLimit Then
                            Exit For
                        Else
                            count += 1
                        End If
                    Next
                End If
                txtSymerenTusin.Clear()
                txtSymerenTusin.SelectionColor = Color.Blue
                ' Bold is added to the current style; the font only affects text inserted through
                ' SelectedText, while AppendText reuses the selection format.
                Dim fnt As Font = New Font(txtSymerenTusin.SelectionFont.FontFamily, txtSymerenTusin.SelectionFont.Size, txtSymerenTusin.SelectionFont.Style Or FontStyle.Bold)
                txtSymerenTusin.SelectionFont = fnt
                txtSymerenTusin.SelectedText = channelTitle & " 新着情報" & vbCrLf
                txtSymerenTusin.AppendText(channelLink & vbCrLf & vbCrLf)

                For Each st In symerenTusinList
                    Dim str As String = st.UpdateDate.Month & "月" & st.UpdateDate.Day & "日：" & st.Title & vbCrLf
                    ' Any line containing this word, in the title or the date part, is written red
                    ' and bold; other lines go out with the current format.
                    If str.Contains("重要") Then
                        txtSymerenTusin.SelectionColor = Color.Red
                        Dim fnt1 As Font = New Font(txtSymerenTusin.SelectionFont.FontFamily, txtSymerenTusin.SelectionFont.Size, txtSymerenTusin.SelectionFont.Style Or FontStyle.Bold)
                        txtSymerenTusin.SelectionFont = fnt1
                        txtSymerenTusin.SelectedText = str
                        txtSymerenTusin.AppendText(st.link & vbCrLf & vbCrLf)
                    Else
                        txtSymerenTusin.AppendText(str)
                        txtSymerenTusin.AppendText(st.link & vbCrLf & vbCrLf)
                    End If
                Next

            Catch ex As Exception
                ErrorHandler.ProcessError(ex, String.Empty, MethodBase.GetCurrentMethod.Name & " エラー発生")
            Finally
                ' Closed in Finally so the response is released whether parsing and display
                ' succeed or throw.
                If res IsNot Nothing Then
                    res.Close()
                End If
            End Try

        Catch ex As Exception
            ErrorHandler.ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the clicked link in the default handler only when it parses as an absolute http or
    ''' https URI; then collapses the selection left by Find so no text stays highlighted.
    ''' </summary>
    Private Sub txtSymerenTusin_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles txtSymerenTusin.LinkClicked
        Dim linkUri As Uri = Nothing
        If Uri.TryCreate(e.LinkText, UriKind.Absolute, linkUri) AndAlso
            (linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps) Then
            Process.Start(linkUri.AbsoluteUri)
        End If
        txtSymerenTusin.Find(e.LinkText)
        txtSymerenTusin.SelectionLength = 0
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Try
            setSymerenTusin()
        Catch ex As Exception
            ErrorHandler.ProcessError(ex, String.Empty, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the disk serial in the Password table and returns True only for a row matching the
    ''' system name, serial and seller ID whose kigen is today or later; failed lookups and expired
    ''' rows fall through to the Boolean default False.
    ''' </summary>
    Private Function setSiyoMessageRam() As Boolean
        ' isRam turns True only after ReadDBRam returns without throwing, so it records whether
        ' the table could be read, not whether a row matched.
        isRam = False
        Try
            Dim passtext = UtilSymeren.getHDDSerialNo()
            UtilSymeren.MyPassword = passtext
            Dim _sellerID = UtilSymeren.SellerID
            ' Single quotes in the serial are doubled so the value stays inside the SQL string
            ' literal; a Nothing serial becomes an empty string.
            Dim SQLpassword As String = "SELECT * FROM Password WHERE Password='" & If(passtext, "").Replace("'", "''") & "'"
            Dim tblPassword As String = "Password"
            Dim _dataSet = UtilSymeren.ReadDBRam(SQLpassword, tblPassword)
            isRam = True
            If _dataSet IsNot Nothing AndAlso _dataSet.Tables(tblPassword).Rows.Count > 0 Then
                For Each row As DataRow In _dataSet.Tables(tblPassword).Rows
                    ' 現在の「せど楽」の情報を取得する
                    Dim systemStr As String

                    ' SystemName 14 matches rows whose ShouhinMei contains the MK-II name; any
                    ' other value matches the Pro name.
                    If UtilSymeren.SystemName = 14 Then
                        systemStr = "せど楽MK-II"
                    Else
                        systemStr = "せど楽Pro"
                    End If

                    If row("ShouhinMei").ToString.Contains(systemStr) Then
                        If row("Password").ToString.Trim = passtext Then
                            If row("SellerID").ToString.Trim = _sellerID Then
                                If UtilSymeren.SystemName = 14 Then
                                    ' For system 14 the flag is True only when ShouhinMei also
                                    ' contains this word; for other systems it is always True.
                                    If Not row("ShouhinMei").ToString.Contains("疾風") Then
                                        UtilSymeren.isSelvotroSyuppinTool = False
                                    Else
                                        UtilSymeren.isSelvotroSyuppinTool = True
                                    End If
                                Else
                                    UtilSymeren.isSelvotroSyuppinTool = True
                                End If
                                If Not IsDBNull(row("isKeiyaku")) Then
                                    isKeiyaku = row("isKeiyaku")
                                End If
                                If Not IsDBNull(row("kigen")) Then
                                    If IsDate(row("kigen")) Then
                                        SiyouKigen = row("kigen")
                                    Else
                                        ' An unparsable or null kigen falls back to a fixed early
                                        ' date that is before today, so that row can never return
                                        ' True.
                                        SiyouKigen = New Date(1900, 1, 1)
                                    End If
                                Else
                                    SiyouKigen = New Date(1900, 1, 1)
                                End If
                                KojinMessage = row("Message")
                                If Not IsDBNull(row("UserID")) Then
                                    If IsNumeric(row("UserID")) Then
                                        Parameters.UserID = row("UserID")
                                    End If
                                End If
                                If Not IsDBNull(row("PasswordID")) AndAlso IsNumeric(row("PasswordID")) Then
                                    Parameters.PasswordID = row("PasswordID")
                                    UtilSymeren.PasswordID = row("PasswordID")
                                Else
                                    UtilSymeren.ErrorLog("PasswordIDを取得できず。", False)
                                End If

                                ' A matching but expired row does not stop the loop; later rows
                                ' may still match and return True.
                                If SiyouKigen >= Now.Date() Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ErrorHandler.ProcessError(ex, String.Empty, MethodBase.GetCurrentMethod.Name & " エラー発生")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Downloads the pass file into TempPass, picks the first line whose decrypted fields 0, 3 and
    ''' 5 equal the disk serial, seller ID and system version, and copies decrypted fields 6, 7, 8
    ''' and 10 into the state fields.
    ''' </summary>
    Private Sub SetSiyouMessage()
        Dim passtext = UtilSymeren.getHDDSerialNo()
        Dim _sellerID = UtilSymeren.SellerID
        Dim _userDat As String = Nothing

        Dim count As Integer = 0
        ' Retries the download every 100 ms; after 100 failures, roughly ten seconds plus download
        ' time, it shows the error and End terminates the application.
        Do
            Try

                Using client As System.Net.WebClient = New System.Net.WebClient()
                    Dim fileName As String = My.Application.Info.DirectoryPath & "\TempPass"
                    ' Deleting first keeps a stale TempPass from an earlier run from being read if
                    ' the download leaves no file.
                    If IO.File.Exists(fileName) Then IO.File.Delete(fileName)
                    client.DownloadFile(PassURL, fileName)
                End Using
            Catch ex As Exception
                count += 1
                Sleep(100)
                Application.DoEvents()
                If count >= 100 Then
                    MsgBox("ログインエラー　インターネットに接続できるか確認してください。" & vbCrLf & ex.ToString)
                    End
                End If
                Continue Do
            End Try
            Exit Do
        Loop

        Dim datText As String = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\TempPass", System.Text.Encoding.Default)

        ' An empty download throws instead of silently matching no line; the file is only deleted
        ' after this check passes.
        If datText.Trim = "" Then Throw New ApplicationException("ログインファイルが空です")
        My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath & "\TempPass",
                                FileIO.UIOption.OnlyErrorDialogs,
                                FileIO.RecycleOption.DeletePermanently)

        Dim textSplit As String()
        ' Split on carriage return only, so each line after the first keeps a leading line feed,
        ' which the Trim calls on the compared fields strip.
        textSplit = datText.Split(Chr(13))

        For Each kekka As String In textSplit
            Dim systemVer As String
            If UtilSymeren.SystemName = 14 Then
                systemVer = "1.0.0.0"
            Else
                systemVer = "3.0.0.0"
            End If
            ' At least 11 comma fields are needed because field 10 is read below.
            If kekka.Split(",").Length > 10 Then
                If UtilSymeren.DecryptString(kekka.Split(",")(0).Trim) = passtext Then
                    If UtilSymeren.DecryptString(kekka.Split(",")(3).Trim) = _sellerID Then '1510　追記
                        If UtilSymeren.DecryptString(kekka.Split(",")(5).Trim) = systemVer Then
                            _userDat = kekka
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        If _userDat IsNot Nothing Then
            If _userDat.Split(",").Length > 10 Then
                ' Field 6 is decrypted without Trim and assigned to a Date through late-bound
                ' conversion, so a value that does not convert throws out of this method.
                SiyouKigen = UtilSymeren.DecryptString(_userDat.Split(",")(6))            '期限
                isKeiyaku = UtilSymeren.DecryptString(_userDat.Split(",")(7))            '契約ツールかどうかを判断する
                UtilSymeren.isSelvotroSyuppinTool = UtilSymeren.DecryptString(_userDat.Split(",")(8))            '手数料監視 110719
                KojinMessage = UtilSymeren.DecryptString(_userDat.Split(",")(10))            '個人用のメッセージ 130902
            End If
        End If
    End Sub

    Public Sub New()
        ' Registered before InitializeComponent, so the handler is in place while the form and its
        ' components are created.
        ErrorHandler.Register()
        InitializeComponent()
        init()
        initThredTimer()

        ' For two specific seller IDs a fixed token is assigned; any other ID leaves
        ' Parameters.MWSAuthToken unchanged.
        If Parameters.SellerID = "SELLER_ID_1" Then
            Parameters.MWSAuthToken = "MWS_AUTH_TOKEN_1"
        ElseIf Parameters.SellerID = "SELLER_ID_2" Then
            Parameters.MWSAuthToken = "MWS_AUTH_TOKEN_2"
        End If
    End Sub

    Private Sub initThredTimer()
        ' 1,800,000 ms is 30 minutes between news refreshes and upload status checks.
        Dim _time As Integer = 1800000
        Timer1.Enabled = True
        Timer1.Interval = _time
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        setSymerenTusin()
        threadQueue.Enqueue(THREAD_CMD_UPLOADSTATUS)
    End Sub

    'アップロードステータスの更新チェック
    Private Sub setUploadError()

        ' SPAPI
        Dim uploadErrorChg As Boolean = False
        Dim uploadStatus As String()
        Try
            ' SpApiOAuthFlag selects the SP-API call or the MWS call; both results are split into
            ' one line per upload, with tab-separated fields.
            If UtilSymeren.SpApiOAuthFlag = True Then
                uploadStatus = UtilAzure.ExcuteSpApiGetUploadStatuses().Split(vbLf)
            Else
                uploadStatus = UtilAzure.ExcuteGetUploadStatusesMwsApi.Split(vbLf)
            End If
        Catch ex As Exception
            ' On failure the processing flag is cleared before returning, so the next queued check
            ' is not left blocked.
            UtilSymeren.ErrorLog("setUploadError()　例外を捕捉したため処理を終了。:" & ex.Message, True)
            SetProcessingFinised(THREAD_CMD_UPLOADSTATUS)
            Return
        End Try

        ' A single empty line means no uploads were returned; the flag is cleared and nothing else
        ' changes.
        If uploadStatus Is Nothing OrElse (uploadStatus.Length = 1 And String.IsNullOrEmpty(uploadStatus(0))) Then
            '2. アップロード結果確認が終わった
            SetProcessingFinised(THREAD_CMD_UPLOADSTATUS)
            UtilSymeren.ErrorLog("アップロード確認(自動)が完了しました。 processingDic.TryUpdate(THREAD_CMD_UPLOADSTATUS, 0, 1)", True)
            Return
        End If

        ' ReDim with Length gives an upper bound of Length, so the array has one extra slot that
        ' Array.Copy leaves empty.
        ReDim latestUploadStatuses(uploadStatus.Length)
        Array.Copy(uploadStatus, latestUploadStatuses, uploadStatus.Length)
        Application.DoEvents()

        Dim errorDataArray As String() = Parameters.ErrorID.Split(",")
        Dim kekkaNature As New List(Of String)
        Dim errorNuture As New List(Of String)

        ' Field 1 of the first line is the newest upload ID; it is saved as checkId and
        ' Parameters.FristID.
        checkId = uploadStatus(0).Split(vbTab)(1)
        Parameters.ExcuteUploadFlag = "True"
        Parameters.FristID = checkId
        If errorDataArray(0) <> "" Then
            errorlist.Clear()
            For Each itm In errorDataArray
                errorlist.Add(itm)
            Next
            ' Removes one empty entry, such as the one produced by the trailing comma in "b,a,".
            errorlist.Remove("")
        End If
        For Each uploadStatuses In uploadStatus
            Dim resultString As String = uploadStatuses

            Dim result() As String = resultString.Split(vbTab)
            ' Scanning stops at the entry equal to Parameters.CheckID, so entries from there on
            ' are not fetched again.
            If result(1) = Parameters.CheckID Then
                Exit For
            End If
            ' Only entries whose status field 2 reads finished or cancelled have a result to
            ' fetch.
            If result(2) = "終了" Or result(2) = "キャンセル" Then
                Dim UploadStatusID As String = result(1)
                Dim Status As String()
                If UtilSymeren.SpApiOAuthFlag = True Then
                    ' The result is split on both line feeds and tabs into one flat array, so
                    ' indices 4 and 8 are positions across the first lines, not columns of one
                    ' line.
                    Status = UtilAzure.ExcuteSpApiGetUploadResult(UploadStatusID).Split(ControlChars.Lf, ControlChars.Tab)
                Else
                    Status = UtilAzure.ExcuteGetUploadResultMwsApi(UploadStatusID).Split(ControlChars.Lf, ControlChars.Tab)
                End If
                ' カッコ内の失敗件数取得
                If Status(4) <> Status(8) OrElse Status(4) = "0" Then
                    If Not errorlist.Contains(result(1)) Then
                        uploadErrorChg = True
                        errorlist.Add(result(1))
                    End If
                End If
            End If
        Next
        Application.DoEvents()
        ' Collects every upload ID in the current response so the pruning below can drop IDs that
        ' no longer appear.
        For Each uploadStatuses In uploadStatus
            Dim resultString As String = uploadStatuses
            Dim result() As String = resultString.Split(vbTab)
            kekkaNature.Add(result(1))
        Next

        ' Pruning runs only when ErrorID was non-empty on entry; in both branches ErrorID is
        ' rebuilt by prepending, so errorlist [a, b] becomes "b,a,".
        If Parameters.ErrorID <> "" Then
            Parameters.ErrorID = ""
            For Each chek As String In errorlist
                If Not kekkaNature.Contains(chek) Then
                    errorNuture.Add(chek)
                End If
            Next
            ' Removal is done in a second loop because errorlist cannot be changed while the loop
            ' above enumerates it.
            For Each strs As String In errorNuture
                errorlist.Remove(strs)
            Next
            For Each kekkas As String In errorlist
                Parameters.ErrorID = kekkas & "," & Parameters.ErrorID
            Next
            errorNuture.Clear()
            kekkaNature.Clear()
        Else
            For Each kekkas As String In errorlist
                Parameters.ErrorID = kekkas & "," & Parameters.ErrorID
            Next
            kekkaNature.Clear()
        End If
        Application.DoEvents()
        '3. アップロード確認(自動)が完了した事をフラグオフの更新
        SetProcessingFinised(THREAD_CMD_UPLOADSTATUS)
        UtilSymeren.ErrorLog("アップロード確認(自動)が完了しました。 processingDic.TryUpdate(THREAD_CMD_UPLOADSTATUS, 0, 1)", True)

        If uploadErrorChg Then

            RaiseEvent Message("処理レポート確認でエラーが見つかりました。アップロード確認にて確認をお願いします。")
            Dim className As String = Nothing
            Dim wName As String = "確認メッセージ"
            ' FindWindow with no class name searches by caption; 0 means no dialog with that
            ' caption is open, so repeated checks do not stack message boxes.
            Dim findWND As Integer = FindWindow(className, wName)
            If findWND = 0 Then
                Application.DoEvents()
                Dim result As MsgBoxResult = MsgBox("処理レポート確認でエラーが見つかりました。アップロード確認にて確認をお願いします。", MsgBoxStyle.OkOnly, "確認メッセージ")
                If result = MsgBoxResult.Ok Then
                    ' Invoke runs the form display on the UI thread.
                    Me.Invoke(New showMWSUploadStatusFrmDeligate(AddressOf showMWSUploadStatusFrm))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reuses the open upload status form if one exists, else creates and shows a new one owned by
    ''' this form.
    ''' </summary>
    Private Sub showMWSUploadStatusFrm()
        If MWSUploadStatusFrm IsNot Nothing Then
            MWSUploadStatusFrm.Focus()
        Else
            MWSUploadStatusFrm = New frmMWSUploadStatus(Me)
            MWSUploadStatusFrm.Show()
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' CheckTask runs on its own thread, started before the timers and message handlers below
        ' are set up.
        checkTaskThread = New System.Threading.Thread(AddressOf CheckTask)
        checkTaskThread.Start()
        '販売init()
        Sales.init()
        'ここまで

        TenMinuteTimer = New System.Timers.Timer(10 * 60 * 1000)

        '繰り返して実行する場合は and True
        TenMinuteTimer.AutoReset = True

        '-有効にする
        TenMinuteTimer.Enabled = True
        '無料で使える登録情報用タイマ

        If dbEnvironment.Environment.MailCheckFlg01 Or dbEnvironment.Environment.MailCheckFlg02 Or dbEnvironment.Environment.MailCheckFlg03 Or dbEnvironment.Environment.MailCheckFlg04 Then

            If dbEnvironment.Environment.MailCheckFlg01 Then
                Dim _time As Date = DateAdd(DateInterval.Minute, 1, Now)
                ' With MailCheckFlg01 set, ExecID 1 is scheduled one minute from now, matching the
                ' 60-second Timer created next.
                UtilSymeren.WriteDB("Update exemanage Set ExecTime = '" & _time & "' Where ExecID = 1")
            End If
            'ここまで

            Timer = New System.Timers.Timer(60 * 1000)

            '繰り返して実行する場合は and True
            Timer.AutoReset = True

            '-有効にする
            Timer.Enabled = True
        End If

        '初期処理　Environmentの中から読み込み　Message受信

        AddHandler Message, AddressOf RecieveMessage
        ' Every listed source raises Message into RecieveMessage, so status text from these forms
        ' and modules reaches one handler.
        AddHandler UtilSymeren.Message, AddressOf RecieveMessage
        AddHandler frmSyuppin.Message, AddressOf RecieveMessage
        AddHandler dbGoods.Message, AddressOf RecieveMessage
        AddHandler Sales.Message, AddressOf RecieveMessage
        AddHandler frmJutyu.Message, AddressOf RecieveMessage
        AddHandler GoodsInfo.Message, AddressOf RecieveMessage
        AddHandler frmPriceChgMWS.Message, AddressOf RecieveMessage
        AddHandler frmKensaku.Message, AddressOf RecieveMessage
        AddHandler frmJutyuFBA.Message, AddressOf RecieveMessage
        AddHandler frmSelvotroSyuppin.Message, AddressOf RecieveMessage
        AddHandler frmFBADataConvert.Message, AddressOf RecieveMessage
        AddHandler frmExcelUpload.Message, AddressOf RecieveMessage


        ' SystemName 14 also sets the window title; 18 additionally tries makeSessionID and
        ' reports the remote connection only when it returns True.
        If UtilSymeren.SystemName = 14 Then
            Text = "せど楽MK-II"
            RaiseEvent Message("せど楽、起動しました。")
            RecieveMessage("S:起動バージョン:" & Parameters.Version)
        ElseIf UtilSymeren.SystemName = 18 Then
            RaiseEvent Message("せど楽、起動しました。")
            RecieveMessage("S:起動バージョン:" & Parameters.Version)
            If (makeSessionID()) Then
                RaiseEvent Message("リモート接続を開始しました。")
            End If

        End If

        If Parameters.SpApiOAuthFlag = False Then
            RaiseEvent Message("一部のMWS機能は既に利用できなくなっています。SP-APIへの切り替えをお願いします。")
        End If
        ' Clears the default proxy for WebRequest objects created after this point.
        System.Net.WebRequest.DefaultWebProxy = Nothing

    End Sub

End Class
End Namespace
