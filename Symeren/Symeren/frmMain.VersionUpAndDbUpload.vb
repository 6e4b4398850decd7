Option Explicit On
Imports System.Data.OleDb
Imports VBReport.Document
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports Newtonsoft.Json.Linq
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Net.Http
Imports System.Web
Imports System.Text.Encoding
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Symeren.DataBase

Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click,
        ToolStripMenuItem2.Click, ToolStripMenuItem3.Click, ToolStripMenuItem4.Click, ToolStripMenuItem5.Click
        Try
            Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' Split(" ") splits only on the half-width space, so the full-width space at the start
            ' of the suffix stays in the token and is removed together with the suffix text. A
            ' text without a colon or without a second token throws IndexOutOfRangeException,
            ' which the Catch turns into the same "no backup here" message.
            FolderName = item.Text.Split(":")(1).Split(" ")(1).Replace("　の価格に戻す。", "").Replace("/", "")
            ' An item whose token is exactly the suffix reduces to an empty name, so no restore
            ' window opens for it.
            If FolderName = "" Then
                MsgBox("バックアップが無い場所を選びました。バックアップの日付が表示してある場所を選択してください。", MsgBoxStyle.OkOnly, "せど楽")
            Else
                ' The restore window is kept to one instance. An existing one is un-minimized and
                ' focused, but FolderName has already been overwritten before that happens.
                If RestorePriceFrm IsNot Nothing Then
                    If RestorePriceFrm.WindowState = FormWindowState.Minimized Then
                        RestorePriceFrm.WindowState = FormWindowState.Normal
                    End If
                    RestorePriceFrm.Focus()
                Else
                    RestorePriceFrm = New frmRestorePrice
                    RestorePriceFrm.Show()
                End If
            End If
        Catch ex As Exception
            ' Index errors come from items that have no backup date. They get a user-facing
            ' message, and like every other error they are still passed to ProcessError.
            If TypeOf ex Is IndexOutOfRangeException Then
                MsgBox("バックアップが無い場所を選びました。バックアップの日付が表示してある場所を選択してください。", MsgBoxStyle.OkOnly, "せど楽")
            End If
            ProcessError(ex, String.Empty, MethodBase.GetCurrentMethod.Name + " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Sends an operation-log line by navigating the LogBrowser control to a log URL that carries
    ''' seller, password id, Mk2Status, the message and the local time.
    ''' </summary>
    Public Sub OperationLog(Message As String)
        Dim Now As DateTime = Date.Now
        ' One fixed notice message is never logged; the method returns before any URL is built.
        If Message = "せど楽からのお知らせ|" Then
            Return
        End If
        Dim url As String = UtilAzure.VendorUrl("https://www.tool-portal.example/mk2log.php?sellerid=") & SellerID & "&passwordid=" & PasswordID & "&status=" & CStr(Mk2Status) & "&mesmes=" & Message & "&uptime=" & Format(Now, "yyyy-MM-ddTHH:mm:ss")
        ' LogBrowser may only be touched on the UI thread. When the caller is on another thread,
        ' the URL and control are handed to SetLbl through Me.Invoke, which blocks until the UI
        ' thread has run it.
        If LogBrowser.InvokeRequired Then
            Dim res As New setLabelCallback(AddressOf SetLbl)
            Me.Invoke(res, New Object() {url, LogBrowser})
        Else
            LogBrowser.Url = New Uri(url)
        End If
    End Sub

    ''' <summary>
    ''' Reachability probe that sends a HEAD request and reports True only if GetResponse returns.
    ''' HttpWebResponse throws for error status codes as well as for network failures, so an HTTP
    ''' error also yields False.
    ''' </summary>
    Private Function InternetCheck(hostname As String) As Boolean
        Dim _siteURI As String = hostname
        Dim wrs As HttpWebResponse = Nothing

        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(_siteURI), HttpWebRequest)
            request.Method = "HEAD"
            wrs = CType(request.GetResponse, System.Net.HttpWebResponse)
        Catch
            Return False

        Finally
            ' The Finally block runs even after the Return inside Catch, so a response that was
            ' obtained is always closed.
            If wrs IsNot Nothing Then wrs.Close()

        End Try
        Return True
    End Function
    ''' <summary>
    ''' Second reachability probe that uses a GET with a 1000 ms timeout. It reads and discards the
    ''' whole body, returning True only when the request and the read finish without any exception.
    ''' </summary>
    Private Function InternetCheck2(hostname As String) As Boolean
        Try
            'httpリクエストを行う
            Dim myRequest As HttpWebRequest = CType(WebRequest.Create(hostname), HttpWebRequest)

            '応答を取得する
            myRequest.Timeout = 1000
            Dim myResponse As HttpWebResponse = CType(myRequest.GetResponse(), HttpWebResponse)

            'HTMLを取得する
            Dim myResponseStream As System.IO.Stream = myResponse.GetResponseStream()
            Dim myStreamReader As System.IO.StreamReader = New System.IO.StreamReader(myResponseStream, System.Text.Encoding.UTF8)
            Dim str As String = myStreamReader.ReadToEnd()
            myStreamReader.Close()
            myResponseStream.Close()
            myResponse.Close()

        Catch htmlEx As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Opens a remote session in two steps: first it fetches a token, then it trades that token for
    ''' a session number, storing the number in RemoteSessionID. The function name acts as the
    ''' return value; it starts as False, and any exception leaves it False because the Catch is
    ''' empty.
    ''' </summary>
    Private Function makeSessionID() As Boolean
        makeSessionID = False
        setCtrl(Cursors.WaitCursor, Cursor)
        Try
            Dim client As WebClient = New WebClient()
            client.Headers.Add("User-Agent", "Sedozilla/4.0 (compatible; MSIE 6.0; Windows XP)")
            Dim defaultstr As System.IO.Stream =
                client.OpenRead(UtilAzure.VendorUrl("https://www.tool-portal.example/remoteconnect.php?cmd=gettoken&passwordid=") & PasswordID & "&sellerid=" & SellerID)

            ' Both server replies are decoded as Shift_JIS and read as tab-separated
            ' "KEY<TAB>value" lines.
            Dim enc2 As Encoding = Encoding.GetEncoding("Shift_JIS") '文字コードを指定する
            Dim sr2 As New System.IO.StreamReader(defaultstr, enc2)
            Dim result2 As String = sr2.ReadToEnd()
            sr2.Close()
            defaultstr.Close()
            Dim result3 As New StringReader(result2)
            Dim line As String = ""
            Dim token As String = ""
            Do
                line = result3.ReadLine
                If line Is Nothing Then
                    Exit Do
                End If
                Dim line2 As String() = line.Split(Chr(9))
                ' A TOKENID line counts only if its value is numeric and at least 1000. If several
                ' lines qualify, the last one wins. If none qualify, token stays empty and the
                ' second request is still sent with an empty token. A TOKENID line with no tab
                ' throws and ends the whole method with False.
                If line2(0) = "TOKENID" Then
                    If IsNumeric(line2(1)) Then
                        If CDbl(line2(1)) >= 1000 Then
                            token = line2(1)
                        End If
                    End If
                End If
            Loop
            result3.Close()
            ' The second request reuses the same WebClient, so it also carries the custom
            ' User-Agent header.
            defaultstr =
                    client.OpenRead(
                        UtilAzure.VendorUrl("https://www.tool-portal.example/remoteconnect.php?token=") & token & "&passwordid=" & PasswordID & "&sellerid=" & SellerID)

            Dim sr As New System.IO.StreamReader(defaultstr, enc2)
            Dim result As String = sr.ReadToEnd()
            sr.Close()
            defaultstr.Close()
            Dim result4 As New StringReader(result)
            line = ""
            Do While True
                line = result4.ReadLine


                If line Is Nothing Then
                    Exit Do
                End If
                Dim line2 As String() = line.Split(Chr(9))
                ' The session number follows the same rule as the token: numeric and at least
                ' 1000. CInt rounds a fractional value, and a value beyond the Integer range
                ' throws, which results in False.
                If line2(0) = "SESSION" Then
                    If IsNumeric(line2(1)) Then
                        If CDbl(line2(1)) >= 1000 Then
                            RemoteSessionID = CInt(line2(1))
                            makeSessionID = True
                        End If
                    End If
                End If
            Loop
            result4.Close()
            ' After a successful session, an entry recording it is logged by opening the log URL
            ' directly on this client rather than through OperationLog. Only the stream is opened
            ' and closed; its content is never read.
            If makeSessionID Then
                Dim Now As DateTime = Date.Now
                Dim mesage As String = "セッション確立:" & RemoteSessionID
                Dim url As String = UtilAzure.VendorUrl("https://www.tool-portal.example/mk2log.php?sellerid=") & SellerID & "&passwordid=" & PasswordID & "&status=" & CStr(Mk2Status) & "&mesmes=" & mesage & "&uptime=" & Format(Now, "yyyy-MM-ddTHH:mm:ss")

                defaultstr = client.OpenRead(url)

                defaultstr.Close()
                Return True
            End If
        Catch ex As Exception
        End Try
        ' This cursor reset is reached only when no session was established or an exception was
        ' swallowed.
        setCtrl(Cursors.Default, Cursor)
    End Function

    ''' <summary>
    ''' Checks whether this installation is on the server's list of version-up targets. Every line
    ''' of the list must parse as a number, which is compared with Parameters.PasswordID.
    ''' </summary>
    Private Function VersionupTargetIdCheck() As Boolean
        VersionupTargetIdCheck = False
        Try
            Dim client As WebClient = New WebClient()
            Dim defaultstr As System.IO.Stream =
               client.OpenRead(UtilAzure.VendorUrl("https://www.tool-portal.example/symeren/version-up/veruplist.txt"))

            Dim enc2 As Encoding = Encoding.GetEncoding("Shift_JIS") '文字コードを指定する
            Dim sr2 As New System.IO.StreamReader(defaultstr, enc2)
            Dim result2 As String = sr2.ReadToEnd()
            sr2.Close()
            defaultstr.Close()
            Dim result3 As New StringReader(result2)
            Dim line As String = ""

            ' The loop does not stop at the first match. Any line that CDbl cannot convert,
            ' including a blank line, throws and jumps to the Catch.
            Do
                line = result3.ReadLine
                If line Is Nothing Then
                    Exit Do
                End If
                If CDbl(line.Trim) = Parameters.PasswordID Then
                    VersionupTargetIdCheck = True
                End If

            Loop
            result3.Close()
        Catch ex As Exception
            ' Any failure counts as being a target, whether the download, the decoding or a
            ' non-numeric line, so an unreachable list results in True.
            VersionupTargetIdCheck = True
        End Try
    End Function


    ''' <summary>
    ''' Opens the data-import video through the shell's default handler, then records the click with
    ''' RecieveMessage; launch failures go to ProcessError.
    ''' </summary>
    Private Sub 動画マニュアルデータ取り込みの手順ToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Try
            System.Diagnostics.Process.Start("https://youtu.be/jq0-CaOX8aI")
            Call RecieveMessage("S:動画マニュアル　データ取り込みの手順　クリック")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name + " エラー発生")
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the previous handler, for the video on order-related MWS settings.
    ''' </summary>
    Private Sub 動画マニュアルToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Try
            System.Diagnostics.Process.Start("https://youtu.be/B5rlbHIVzcY")
            Call RecieveMessage("S:動画マニュアル　「受注関係１」　MWS設定の手順　クリック")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name + " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the version-up label opens the public information page and records that it was
    ''' shown.
    ''' </summary>
    Private Sub lblVerUp_Click(sender As Object, e As EventArgs) Handles lblVerUp.Click
        Try
            System.Diagnostics.Process.Start("https://info.tool-home.example/")
            Call RecieveMessage("S:バージョンアップ表示でせど楽通信表示")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name + " エラー発生")
        End Try
    End Sub
    ''' <summary>
    ''' Opens the contact page in the default browser and logs the click.
    ''' </summary>
    Private Sub お問い合わせToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles お問い合わせToolStripMenuItem.Click
        Try
            System.Diagnostics.Process.Start("https://www.tool-home.example/contact.html")
            Call RecieveMessage("S:お問い合わせ　クリック")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name + " エラー発生")
        End Try
    End Sub
    ''' <summary>
    ''' Announces the action through the Message event before showing the listing-limit form
    ''' modally, so the caller is blocked until the dialog closes.
    ''' </summary>
    Private Sub 出品制限ToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles 出品制限ToolStripMenuItem.Click
        RaiseEvent Message("S:出品制限画面起動")
        frmSyuppinLimit.ShowDialog()
    End Sub
    ''' <summary>
    ''' Keeps one difference-import window. The "Is Nothing = False" test means the form already
    ''' exists, and in that case it is only focused. A new one is created with this form as its
    ''' owner argument.
    ''' </summary>
    Private Sub 差分データ取り込みToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles 差分データ取り込みToolStripMenuItem.Click
        Try
            If FBADataImportFrm Is Nothing = False Then
                FBADataImportFrm.Focus()
            Else
                FBADataImportFrm = New frmFBADataImport(Me)
                FBADataImportFrm.Show()
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name + " エラー発生")
        End Try

    End Sub

    ''' <summary>
    ''' Runs the schema and settings migrations oldest first. Each one is guarded by its own
    ''' Parameters flag, so after it succeeds, later calls skip it.
    ''' </summary>
    Private Sub VersionUpSymeren()
        VersionUp_20210329()
        VersionUp_20210412()
        VersionUp_20210622()
    End Sub

    ''' <summary>
    ''' Adds six Yes/No columns to OrderByReport, then copies every ReserveAnOrder row into it in
    ''' receipt-date order. The INSERT has no column list, so OrderByReport must have
    ''' ReserveAnOrder's columns in the same order, followed by the six new ones.
    ''' </summary>
    Private Sub VersionUp_20210329()
        If Parameters.isSuspendedAdded = False Then
            ' These ALTER statements run before the checks below, so they are issued even when the
            ' copy step is skipped.
            WriteDB("ALTER TABLE OrderByReport ADD COLUMN isPrime YesNo ")
            WriteDB("ALTER TABLE OrderByReport ADD COLUMN isExpedited YesNo ")
            WriteDB("ALTER TABLE OrderByReport ADD COLUMN isCOD YesNo ")
            WriteDB("ALTER TABLE OrderByReport ADD COLUMN isSchedule YesNo ")
            WriteDB("ALTER TABLE OrderByReport ADD COLUMN needsTrackingNo YesNo ")
            WriteDB("ALTER TABLE OrderByReport ADD COLUMN isSuspended YesNo ")

            ' When the goods query returns Nothing, the flag is set without copying any rows,
            ' which the inline comment treats as already upgraded.
            If ReadDB("Select GoodsId FROM goods", "goods") Is Nothing Then
                'すでにバージョンアップ済なら何もしない
                Parameters.isSuspendedAdded = True
                Return
            End If

            ' Installations on the ramserver system mark the step done without copying rows.
            If SystemName = SystemNames.ramserver Then
                Parameters.isSuspendedAdded = True
                Return
            End If


            Dim ds As DataSet = ReadDB("Select * FROM ReserveAnOrder ORDER BY OrderReceptDate", "ReserveAnOrder")

            If ds IsNot Nothing Then
                For Each dt As DataTable In ds.Tables
                    For Each dr As DataRow In dt.Rows
                        Dim conma As String = String.Empty
                        For Each dc As DataColumn In dt.Columns
                            ' Each column is turned into SQL text. Strings are trimmed, which also
                            ' writes back into the in-memory row, and single quotes are doubled. A
                            ' DBNull string becomes ''. Dates are quoted using their default
                            ' string form. Any other DBNull becomes Null, and other values are
                            ' inserted as bare text. For example, ("AB ", 3, DBNull int) gives
                            ' "'AB',3,Null,".
                            If dc.DataType Is GetType(String) Then
                                dr(dc) = dr(dc).ToString.Trim
                                conma = conma & "'" & dr(dc).ToString.Replace("'", "''") & "',"
                            ElseIf dc.DataType Is GetType(Date) Then
                                conma = conma & "'" & dr(dc) & "',"
                            Else
                                conma = conma & If(IsDBNull(dr(dc)), "Null", dr(dc)) & ","
                            End If
                        Next
                        ' These are the six new columns. The five zeros set isPrime through
                        ' needsTrackingNo to False, and -1 (Access True) marks each copied order
                        ' as isSuspended.
                        conma = conma & "0,0,0,0,0,-1"
                        WriteDB("INSERT INTO OrderByReport VALUES(" & conma & ")")
                    Next
                Next
            End If

            ' The flag is set only after every insert has run. If an exception escapes before this
            ' point, the flag stays False and the whole step, including the ALTERs and inserts,
            ' runs again next time.
            Parameters.isSuspendedAdded = True
        End If
    End Sub

    ''' <summary>
    ''' Adds four delivery-mail body columns to Environment and fills them. The existing
    ''' DeliveryOther2 body is carried over from the Parameters table.
    ''' </summary>
    Private Sub VersionUp_20210412()
        If Parameters.isDeliveryCompanyAdded = False Then


            Dim bodyof15 As String = String.Empty
            ' The old body is read before the new columns are written, and its single quotes are
            ' doubled so it can go inside a quoted SQL literal. If no body is found, or it is
            ' empty, default body 9 is used.
            Dim ds15 As DataSet = ReadDB("Select Value From [Parameters] WHERE Key = 'DeliveryOther2'", "Parameters")
            If ds15 IsNot Nothing Then
                bodyof15 = Replace(CStr(ds15.Tables(0).Rows(0)(0)), "'", "''")
            End If
            If String.IsNullOrEmpty(bodyof15) Then
                bodyof15 = GetDefaultDeliveryMailBody(9)
            End If

            WriteDB("ALTER TABLE Environment ADD COLUMN DeliveryClickPost Text ")
            WriteDB("ALTER TABLE Environment ADD COLUMN DeliveryYuPacket Text ")
            WriteDB("ALTER TABLE Environment ADD COLUMN DeliveryOther2 Text ")
            WriteDB("ALTER TABLE Environment ADD COLUMN DeliveryOther3 Text ")

            ' These UPDATEs have no WHERE clause, so they set the column in every Environment row.
            WriteDB("UPDATE Environment SET DeliveryClickPost = '" & GetDefaultDeliveryMailBody(6) & "' ")
            WriteDB("UPDATE Environment SET DeliveryYuPacket = '" & GetDefaultDeliveryMailBody(7) & "' ")
            WriteDB("UPDATE Environment SET DeliveryOther2 = '" & bodyof15 & "' ")
            WriteDB("UPDATE Environment SET DeliveryOther3 = '" & GetDefaultDeliveryMailBody(10) & "' ")

            ' Remaps a stored default delivery-mail choice of 6 to 8, keeping users who had chosen
            ' option 6 on the matching option after the new entries are added.
            WriteDB("UPDATE Environment SET DeliveryMailDefault = 8 WHERE DeliveryMailDefault = 6 ")

            ' The third shipping method and company are both set to SONOTA as part of the same
            ' step.
            Parameters.ShipMethod3 = SONOTA
            Parameters.ShipCompany3 = SONOTA


            Parameters.isDeliveryCompanyAdded = True
        End If
    End Sub

    ''' <summary>
    ''' One-time check that raises a mail-check interval below MININUM_MAIL_CHECK_INTERVAL up to
    ''' that minimum and tells the user. The flag is set whether or not a change was needed, so the
    ''' check never repeats.
    ''' </summary>
    Private Sub VersionUp_20210622()
        If Parameters.isMinumumCheckIntervalChanged = False Then
            If dbEnvironment.Environment.MailCheckInterval < MININUM_MAIL_CHECK_INTERVAL Then
                WriteDB(String.Format("UPDATE Environment SET MailCheckInterval = {0}", MININUM_MAIL_CHECK_INTERVAL))

                Dim Message As String = "定期チェック間隔の最小値が15分となったため、定期チェック間隔設定を15分に変更しました。"
                Dim caption As String = "設定値変更確認メッセージ"
                Call MessageBox.Show(Message, caption,
                          MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Parameters.isMinumumCheckIntervalChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Entry point for the unattended upload; mode 1 skips every confirmation and result dialog.
    ''' </summary>
    Private Sub DB_Upload_BY()
        DB_UP(1)
    End Sub
    ''' <summary>
    ''' Packs the database, logs and selected files into a zip, sends it by FTP, and posts a
    ''' notification mail request. Mode 0 is interactive and asks first. Any other mode, in practice
    ''' 1, runs silently and first clears the isSendDatabase flag in the ram database.
    ''' </summary>
    Private Sub DB_UP(ByVal mode As Integer)
        Dim client As WebClient
        Dim sr As StreamReader
        Dim ms As Stream
        Try
            Dim fi As New IO.FileInfo(SymerenFolder & "\SymerenDatabase.mdb")
            Dim filesize As Long = fi.Length

            If mode = 0 Then

                ' A database larger than 100,000,000 bytes gets a confirmation that warns the
                ' upload will take long. Answering No in either dialog aborts before anything is
                ' copied.
                If filesize > 1000 * 1000 * 100 Then
                    If MsgBoxResult.No = MsgBox("データベースとエラーログを「せど楽」サーバーにアップロードします。" & vbCrLf & vbCrLf _
                            & "商品データが多いため時間がかかることが予想されます。" & vbCrLf _
                            & "「はい」を押してから、完了メッセージが出るまでお待ちください。", MsgBoxStyle.YesNo, "アップロード確認") Then
                        Return
                    End If
                Else
                    If MsgBoxResult.No = MsgBox("データベースとエラーログを「せど楽」サーバーにアップロードします。" & vbCrLf _
                            & "「はい」を押してから、完了メッセージが出るまでお待ちください。", MsgBoxStyle.YesNo, "アップロード確認") Then
                        Return
                    End If

                End If
                RecieveMessage("データベースを「せど楽」サーバーにアップロード 開始")
            Else
                RecieveMessage("S:DBアップロード開始（fromラム)")
                WriteDBRam("update Password set isSendDatabase = 'false' where passwordid ='" & Parameters.PasswordID & "'")
                RecieveMessage("S:DBアップロード終了（fromラム)")

            End If
            ' The staging folder name combines the seller id with a timestamp down to the second,
            ' so it doubles as the zip and remote file name.
            Dim todayFolderName As String = SellerID & "_" & Format(Date.Now, "yyyy-MM-dd_HH-mm-ss")
            If Not IO.Directory.Exists(SymerenFolder & "\" & todayFolderName) Then
                IO.Directory.CreateDirectory(SymerenFolder & "\" & todayFolderName)
            End If
            File.Copy(SymerenFolder & "\SymerenDatabase.mdb",
                            SymerenFolder & "\" & todayFolderName & "\SymerenDataBase.mdb", True)

            Dim uploadFolder() As String = {"EntryGoods_Log", "PriceChange_Log", "ExcelUpload_Log",
                 "UploadTemp_Log", "SyukaTuti_Log", "BackUp", "Report", "DownloadOrder_Log"}
            Dim uploadFolderPath As String = Path.Combine(SymerenFolder, todayFolderName)

            For Each coreFolder As String In uploadFolder

                If IO.Directory.Exists(Path.Combine(SymerenFolder, coreFolder)) Then
                    If coreFolder = "BackUp" Then
                        ' BackUp is copied only when the database is under 300,000,000 bytes.
                        ' After copying, its subfolders are sorted by name in descending order and
                        ' all but the first five are deleted from the staged copy. For example,
                        ' with seven folders, indices 0 to 4 are kept and 5 and 6 are removed. The
                        ' originals are untouched.
                        If filesize < 1000 * 1000 * 300 Then
                            My.Computer.FileSystem.CopyDirectory(Path.Combine(SymerenFolder, coreFolder), Path.Combine(uploadFolderPath, coreFolder))

                            '各部屋５個までにする
                            Dim dirs() As String
                            dirs = IO.Directory.GetDirectories(uploadFolderPath & "\BackUp")
                            Array.Sort(dirs)
                            Array.Reverse(dirs)
                            Dim count As Integer = 0
                            For Each dir As String In dirs
                                If count > 4 Then
                                    Directory.Delete(dir, True)
                                End If
                                count = count + 1
                            Next
                        End If

                    Else
                        My.Computer.FileSystem.CopyDirectory(Path.Combine(SymerenFolder, coreFolder), Path.Combine(uploadFolderPath, coreFolder))
                    End If
                End If
            Next

            If File.Exists(SymerenFolder & "\ErrorLog.txt") Then
                File.Copy(SymerenFolder & "\ErrorLog.txt",
                            SymerenFolder & "\" & todayFolderName & "\ErrorLog.txt", True)
            End If
            If File.Exists(SymerenFolder & "\EntryGoods.txt") Then
                File.Copy(SymerenFolder & "\EntryGoods.txt",
                            SymerenFolder & "\" & todayFolderName & "\EntryGoods.txt", True)
            End If

            If File.Exists(SymerenFolder & "\ExcelUpload.txt") Then
                File.Copy(SymerenFolder & "\ExcelUpload.txt",
                            SymerenFolder & "\" & todayFolderName & "\ExcelUpload.txt", True)
            End If

            If File.Exists(SymerenFolder & "\PriceChange.txt") Then
                File.Copy(SymerenFolder & "\PriceChange.txt",
                            SymerenFolder & "\" & todayFolderName & "\PriceChange.txt", True)
            End If

            If File.Exists(SymerenFolder & "\SymerenReport.xls") Then
                File.Copy(SymerenFolder & "\SymerenReport.xls",
                            SymerenFolder & "\" & todayFolderName & "\SymerenReport.xls", True)
            End If

            ' Writes a plain list of the top-level file names in SymerenFolder, one per line, into
            ' the staging folder.
            Dim currentFiles As String = String.Empty
            For Each p As String In Directory.GetFiles(SymerenFolder)
                currentFiles = currentFiles & My.Computer.FileSystem.GetName(p) & vbCrLf
            Next
            My.Computer.FileSystem.WriteAllText(SymerenFolder & "\" & todayFolderName & "\CurrentFiles.txt", currentFiles, False)

            Application.DoEvents()
            ' The zip path and source folder are built from the application directory, while
            ' staging happened under SymerenFolder, so this assumes both are the same folder.
            Dim targetPath As String = My.Application.Info.DirectoryPath & "\" & todayFolderName & ".zip"
            Dim sourceFolder As String = My.Application.Info.DirectoryPath & "\" & todayFolderName
            Dim CreateEmptyDirectories As Boolean = True

            Dim fz As FastZip = New FastZip()
            fz.CreateEmptyDirectories = True
            ' The third CreateZip argument is the recurse flag, so the subfolders are included.
            ' The null file and directory filters let every entry through.
            fz.CreateZip(targetPath, sourceFolder, CreateEmptyDirectories, CStr(Nothing), CStr(Nothing))

            Dim cr As System.Net.NetworkCredential =
                New System.Net.NetworkCredential("YOUR_FTP_USER",
                                                 "YOUR_FTP_PASSWORD")


            client = New WebClient

            client.Credentials = cr
            ' The zip is uploaded to a remote path named after the staging folder. A failure here
            ' throws before any mail is requested.
            client.UploadFile(
                UtilAzure.VendorUrl("ftp://ftp.tool-portal.example/www/symeren/user_database/" & todayFolderName & ".zip", "VendorFtpServer"),
                My.Application.Info.DirectoryPath & "\" & todayFolderName & ".zip")
            client.Dispose()

            Dim Body As String = "データベースのアップロードが完了しました。"
            If mode = 1 Then
                Body = Body & "（From ラム）"
            End If
            Body = Body & vbCrLf & "ファイル名は、" & todayFolderName & ".zip" & "　です。"
            Dim FromAdress As String = "password@tool-home.example"
            Dim toadress As String = "support1@tool-home.example"

            Dim Subject As String = "ユーザーデータベースのアップロード完了"
            If mode = 1 Then
                Subject = Subject & "（From ラム）"
            End If

            Dim uri As String = UtilAzure.VendorUrl("https://tool-home.example/mail_send.php")

            Dim utf8 As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
            Dim sj As System.Text.Encoding = System.Text.Encoding.Default
            ' The message and subject are URL-encoded as UTF-8, so the form body is pure ASCII and
            ' GetBytes keeps it intact. The address fields are appended as they are.
            Dim Post As String = "msg=" & HttpUtility.UrlEncode(Body, utf8) _
                 & "&email=" & FromAdress _
                 & "&subj=" & HttpUtility.UrlEncode(Subject, utf8) _
                 & "&to=" & toadress

            Dim Post2 As String = Post
            Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(Post2)

            Dim Request As WebRequest = WebRequest.Create(uri)
            Request.Method = "POST"
            Request.ContentType = "application/x-www-form-urlencoded"
            Request.ContentLength = data.Length

            ms = Request.GetRequestStream()
            ms.Write(data, 0, data.Length)
            ms.Close()

            Dim response As WebResponse = Request.GetResponse()
            ' The reply is decoded with the system default encoding, and only the exact text
            ' "success" counts as a successful mail request.
            sr = New StreamReader(response.GetResponseStream(), sj)

            Dim result As String = sr.ReadToEnd()
            sr.Close()

            ' Only interactive mode reports the outcome. Mode 1 ends without any dialog.
            If mode = 0 Then
                If result = "success" Then
                    RecieveMessage("データベースを「せど楽」サーバーにアップロード 完了")
                    MsgBox("データベースのアップロードが完了しました。" & vbCrLf _
                            & "障害調査の場合は必要に応じてご連絡ください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                Else
                    RecieveMessage("データベースを「せど楽」サーバーにアップロード 失敗")
                    MsgBox("データベースのアップロードが完了しましたので、support1@tool-home.example" _
                           & " までご連絡ください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                End If
            End If

            ' On success the zip and the staging folder are deleted permanently rather than moved
            ' to the recycle bin.
            My.Computer.FileSystem.DeleteFile(targetPath, FileIO.UIOption.OnlyErrorDialogs,
                            FileIO.RecycleOption.DeletePermanently)
            My.Computer.FileSystem.DeleteDirectory(SymerenFolder & "\" & todayFolderName, FileIO.UIOption.OnlyErrorDialogs,
                            FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)

        Catch ex As Exception
            ' Any resource that was created is released here. The zip and staging folder are left
            ' on disk after a failure, since the deletes above are skipped.
            If client IsNot Nothing Then
                client.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Close()
            End If
            If ms IsNot Nothing Then
                ms.Close()
            End If

            ' Interactive failures go through ProcessError. Unattended failures are only recorded
            ' through RecieveMessage.
            If mode = 0 Then
                RecieveMessage("S:DBアップロードエラー")
                ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name + " エラー発生")
            Else
                RecieveMessage("S:DBアップロードエラー（fromラム)")
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Marks a keyword's processing as finished by asking processingDic to replace its value with 0
    ''' only where the current value is 1. The method returns False if the key is absent, the value
    ''' is not 1, or an exception is logged.
    ''' </summary>
    Public Function SetProcessingFinised(keyword As String) As Boolean
        Dim result As Boolean = False
        Try
            result = processingDic.TryUpdate(keyword, 0, 1)
        Catch ex As Exception
            UtilSymeren.ErrorLog("processingDic couldn't update. key:" & keyword & ", ex:" & ex.Message, True)
        End Try
        Return result
    End Function
End Class
End Namespace
