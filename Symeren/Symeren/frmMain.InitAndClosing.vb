' Handles the main window's start-up, shutdown and message list. init checks the launch argument,
' the regional date format, the assembly name, the database file and the licence, then loads
' settings into UtilSymeren's shared state and fills the backup menu. It sets bit 0 of
' UtilSymeren.Mk2Status, which both quit paths clear before sending a status log request through
' LogBrowser. The FormClosing handler stops the worker thread, backs up and may compact the Access
' database, records the logout time and ends the process. ShowMessage time-stamps text and hands
' it to the UI thread, where SetText adds it to lstMessage or, for notices, resizes the list
' around lblRammes.
Imports System.IO
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Text.RegularExpressions


Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread only; ShowMessage marshals calls here. Text containing the notice
    ''' prefix and a pipe is not listed: the part after the first pipe, with semicolons turned into
    ''' line breaks, goes to lblRammes. An empty notice grows lstMessage from 64 to 148 and hides
    ''' the label. A non-empty notice shrinks the list back to 64 and shows the label. When the list
    ''' is already at 64, only the label text is replaced.
    ''' </summary>
    Private Sub SetText(ByVal [text] As String)
        If [text].Contains("せど楽からのお知らせ|") Then
            ' Split(1) is the notice body, because ShowMessage puts "time<Tab>" in front of the
            ' prefix, so the time stays in element 0.
            If [text].Split("|"c)(1) = "" AndAlso lstMessage.Height = 64 Then
                Me.lblRammes.Text = [text].Split("|"c)(1).Replace(";", vbCrLf)
                Dim a As Integer
                ' The height is stepped one pixel at a time from the compact size to the full
                ' size; 64 and 148 are the only two sizes the other branches compare against.
                For a = 64 To 148
                    Me.lstMessage.Height = a
                Next
                Me.lblRammes.Visible = False

            ElseIf [text].Split("|"c)(1) <> "" OrElse lstMessage.Height <> 148 Then
                '標準サイズの時
                If lstMessage.Height = 64 Then
                    Me.lblRammes.Text = [text].Split("|"c)(1).Replace(";", vbCrLf)
                    Exit Sub
                End If
                If [text].Split("|"c)(1) = "" Then
                    Dim a As Integer
                    For a = 64 To 148
                        Me.lstMessage.Height = a
                    Next
                    Me.lblRammes.Visible = False
                    Exit Sub
                End If
                ' The label is shown before the list shrinks, so the space freed below the list is
                ' taken by the notice.
                Me.lblRammes.Visible = True
                Me.lblRammes.Text = [text].Split("|"c)(1).Replace(";", vbCrLf)
                Dim b As Integer
                For b = 148 To 64 Step -1
                    Me.lstMessage.Height = b
                Next
                Exit Sub
            End If

        Else
            ' Inserting at index 0 keeps the newest message at the top of the list.
            Me.lstMessage.Items.Insert(0, [text])
        End If
    End Sub

    ''' <summary>
    ''' Any thread may call this. Text starting with "S:" is status-only and is dropped before it
    ''' reaches the list. Other text gets the current long time and a tab in front, then goes to
    ''' SetText, through Invoke if the call is not on the list's thread.
    ''' </summary>
    Public Sub ShowMessage(ByVal Message As String)

        Dim dt As Date = Now
        Try
            If Message.StartsWith("S:") Then Exit Sub
            Message = dt.ToLongTimeString & vbTab & Message
            If Me.lstMessage.InvokeRequired Then
                Dim d As New SetTextCallback(AddressOf SetText)
                Invoke(d, New Object() {[Message]})
            Else
                SetText([Message])
            End If
        Catch ex As Exception
            ' Errors are reported under this method's name and not rethrown, so a failed message
            ' never breaks the caller.
            ErrorHandler.ProcessError(ex, String.Empty, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        End Try
    End Sub

    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        ' The mask 1111111110 in binary is 1022. ANDing with it clears bit 0, the bit init sets,
        ' and keeps bits 1 to 9. Example: a status of 3 becomes 2.
        UtilSymeren.Mk2Status = UtilSymeren.Mk2Status And Convert.ToInt32("1111111110", 2)
        Dim Uri As String = UtilAzure.VendorUrl("https://www.seller-tools.example/mk2log.php?sellerid=") &
            UtilSymeren.SellerID & "&passwordid=" & Parameters.PasswordID & "&status=" & UtilSymeren.Mk2Status & "&mesmes=" & String.Format("せど楽、終了しました。") _
        & "&uptime=" & Format(Now, "yyyy-MM-ddTHH:mm:ss")
        ' Setting the Url makes the embedded browser issue the log request. Close then raises
        ' FormClosing, which clears the same bit and sends the log again.
        Me.LogBrowser.Url = New Uri(Uri)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shutdown sequence. An open price, import or restore child form cancels the close. Otherwise
    ''' the order is: stop background work, log the exit, back up and maybe compact the database,
    ''' record logout, update the start program, wait for the log request, then End.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing
        Dim initFormClosing As Boolean

        Try
            ' The stored check ID is only updated when errorlist holds entries.
            If errorlist.Count <> 0 Then
                Parameters.CheckID = checkId
            End If
            If PriceChgFrm IsNot Nothing Then
                MsgBox("価格最適化フォームを閉じてから終了してください。", MsgBoxStyle.Critical)
                e.Cancel = True
                ' initFormClosing stops the Finally block from calling End, so the application
                ' keeps running after a cancelled close.
                initFormClosing = True
                If PriceChgFrm.WindowState = FormWindowState.Minimized Then PriceChgFrm.WindowState = FormWindowState.Normal
                Exit Sub
            End If

            If FBADataConvertFrm IsNot Nothing Then
                MsgBox("データ取り込みフォームを閉じてから終了してください。", MsgBoxStyle.Critical)
                e.Cancel = True
                initFormClosing = True
                If FBADataConvertFrm.WindowState = FormWindowState.Minimized Then FBADataConvertFrm.WindowState = FormWindowState.Normal
                Exit Sub
            End If

            If RestorePriceFrm IsNot Nothing Then
                MsgBox("バックアップファイルからの価格戻しフォームを閉じてから終了してください。", MsgBoxStyle.Critical)
                e.Cancel = True
                initFormClosing = True
                If RestorePriceFrm.WindowState = FormWindowState.Minimized Then RestorePriceFrm.WindowState = FormWindowState.Normal
                Exit Sub
            End If

            If SyuppinFrm IsNot Nothing Then SyuppinFrm.Close()
            If Jutyu IsNot Nothing Then Jutyu.Close()
            If KensakuFrm IsNot Nothing Then KensakuFrm.Close()
            If KakusyuSetteiFBA IsNot Nothing Then KakusyuSetteiFBA.Close()
            If FBAJutyu IsNot Nothing Then FBAJutyu.Close()

            ' The timer is disabled before the quit command is sent, so the timer cannot start new
            ' work while the worker drains.
            TenMinuteTimer.Enabled = False
            If checkTaskThread IsNot Nothing Then
                ' The worker thread reads threadQueue, so the quit command is queued behind any
                ' earlier commands. The loop then polls every 50 ms until the thread has exited,
                ' blocking the UI meanwhile.
                threadQueue.Enqueue(THREAD_CMD_QUIT)
                Do While checkTaskThread.IsAlive
                    System.Threading.Thread.Sleep(50)
                Loop
            End If

            lblVerUp.BackColor = Color.Silver
            lblVerUp.ForeColor = Color.Black

            setCtrl("　せど楽を終了しています。" & vbCrLf & "　表示が消えるまで電源を切らないでください。", lblVerUp)
            setCtrl(True, lblVerUp)
            ' DoEvents lets the shutdown label paint before the blocking file work below.
            Windows.Forms.Application.DoEvents()
            Parameters.Version = My.Application.Info.Version.ToString
            UtilSymeren.Mk2Status = UtilSymeren.Mk2Status And Convert.ToInt32("1111111110", 2)

            Dim Uri As String = UtilAzure.VendorUrl("https://www.seller-tools.example/mk2log.php?sellerid=") &
            UtilSymeren.SellerID & "&passwordid=" & Parameters.PasswordID & "&status=" & UtilSymeren.Mk2Status & "&mesmes=" & String.Format("せど楽、終了しました。") _
            & "&uptime=" & Format(Now, "yyyy-MM-ddTHH:mm:ss")
            Me.LogBrowser.Url = New Uri(Uri)

            Dim ds As DataSet
            ds = UtilSymeren.ReadDB("SELECT COUNT(*) FROM goods", "goods")
            Dim kazu As Integer
            If ds IsNot Nothing Then
                kazu = CType(ds.Tables(0).Rows(0)(0), Integer)
                ' The "S:" prefix marks this as a status line that ShowMessage discards.
                RaiseEvent Message("S:全データ " & kazu.ToString & "件")
            End If

            ' When the goods count is 0, or ds was Nothing, backup, pruning and compaction are all
            ' skipped.
            If kazu > 0 Then
                If Not Directory.Exists(UtilSymeren.SymerenFolder & "\BackUp") Then
                    Directory.CreateDirectory(UtilSymeren.SymerenFolder & "\BackUp")
                End If
                File.Copy(UtilSymeren.SymerenFolder & "\SymerenDataBase.mdb", UtilSymeren.SymerenFolder & "\BackUp\SymerenDataBase.mdb", True)
                File.SetCreationTime(UtilSymeren.SymerenFolder & "\BackUp\SymerenDataBase.mdb", Now)

                ' The folder name is the short date without slashes. init only starts when that
                ' date reads like 2021/07/01, so the folder here would be 20210701. A second exit
                ' on the same day overwrites that day's copies.
                If Not Directory.Exists(UtilSymeren.SymerenFolder & "\BackUp\" & Now.ToShortDateString.Replace("/", "")) Then
                    Directory.CreateDirectory(UtilSymeren.SymerenFolder & "\BackUp\" & Now.ToShortDateString.Replace("/", ""))
                End If
                File.Copy(UtilSymeren.SymerenFolder & "\SymerenDataBase.mdb", UtilSymeren.SymerenFolder & "\BackUp\" &
                          Now.ToShortDateString.Replace("/", "") & "\SymerenDataBase.mdb", True)

                ' A single captured time is shared by the file's creation time and the price
                ' backup, so both carry the same stamp.
                Dim dtnow As Date = Now
                File.SetCreationTime(UtilSymeren.SymerenFolder & "\BackUp\" &
                          Now.ToShortDateString.Replace("/", "") & "\SymerenDataBase.mdb", dtnow)

                'GOODSテーブルの価格をbackup
                SaveGoodsPrice(UtilSymeren.SymerenFolder & "\BackUp\" &
                          Now.ToShortDateString.Replace("/", "") & "\BackupPrice", dtnow)

                ' GetDirectories returns full paths with a common prefix. Eight-digit yyyyMMdd
                ' names therefore sort by date, and after reversing, the newest folder comes
                ' first.
                Dim backupFiles() As String = Directory.GetDirectories(UtilSymeren.SymerenFolder & "\BackUp")
                Array.Sort(backupFiles)
                Array.Reverse(backupFiles)
                Dim backupFileCount As Integer = 0
                Dim backupMaxCount As Integer = 5
                ' Two specific seller IDs keep 30 dated folders; everyone else keeps 5.
                If UtilSymeren.SellerID = "SELLER_ID_PLACEHOLDER_1" Or UtilSymeren.SellerID = "SELLER_ID_PLACEHOLDER_2" Then
                    backupMaxCount = 30
                End If
                For Each backup As String In backupFiles
                    ' Folders at index backupMaxCount or later are deleted. Example: with 7
                    ' folders and a limit of 5, indexes 5 and 6, the two oldest, are removed.
                    If (backupFileCount > backupMaxCount - 1) Then
                        Directory.Delete(backup, True)
                    End If
                    backupFileCount += 1
                Next

                Dim u As Date = Now
                Dim isCompact As Boolean
                Dim dx As Date = Parameters.LastCompDate
                ' Compaction runs when 7 or more days have passed since the last one, or daily
                ' once the goods table holds more than 10000 rows.
                If DateDiff(DateInterval.Day, dx, u) >= 7 Then
                    isCompact = True
                Else
                    If kazu > 10000 And DateDiff(DateInterval.Day, dx, u) >= 1 Then
                        isCompact = True
                    End If
                End If

                If isCompact Then
                    RaiseEvent Message("S:DB圧縮")
                    If Not Directory.Exists(UtilSymeren.SymerenFolder & "\CompTemp") Then
                        Directory.CreateDirectory(UtilSymeren.SymerenFolder & "\CompTemp")
                    End If
                    ' The compaction target must not exist already, so any leftover copy in
                    ' CompTemp is deleted first.
                    If My.Computer.FileSystem.FileExists(UtilSymeren.SymerenFolder & "\CompTemp\SymerenDataBase.mdb") Then
                        My.Computer.FileSystem.DeleteFile(UtilSymeren.SymerenFolder & "\CompTemp\SymerenDataBase.mdb", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    End If

                    Dim db As JRO.JetEngine = New JRO.JetEngine
                    Dim oldDb As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & UtilSymeren.SymerenFolder & "\SymerenDataBase.mdb"
                    Dim newDb As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & UtilSymeren.SymerenFolder & "\CompTemp\SymerenDataBase.mdb"
                    ' JRO writes a compacted copy to CompTemp. That copy then overwrites the live
                    ' file, and the temp folder is removed.
                    db.CompactDatabase(oldDb, newDb)
                    File.Copy(UtilSymeren.SymerenFolder & "\CompTemp\SymerenDataBase.mdb", UtilSymeren.SymerenFolder & "\SymerenDatabase.mdb", True)
                    If Directory.Exists(UtilSymeren.SymerenFolder & "\CompTemp") Then
                        Directory.Delete(UtilSymeren.SymerenFolder & "\CompTemp", True)
                    End If
                    ' LastCompDate is only updated after the copy-back succeeds. If any step
                    ' throws, the next exit tries to compact again.
                    Parameters.LastCompDate = u
                    UtilSymeren.ErrorLog("終了時のデータベース最適化が完了しました。", False)
                End If
            End If


            ' This has its own Try, so a failed logout write is reported and the rest of shutdown
            ' still runs.
            Try
                'ログアウト時間の記録
                If Parameters.PasswordID > 0 Then
                    ' A negative return from WriteDBRam is treated as a failed write and only
                    ' logged.
                    If UtilSymeren.WriteDBRam("UPDATE Password SET LogOutTime='" & Now.ToString & "' WHERE PasswordID='" & Parameters.PasswordID & "'") < 0 Then
                        UtilSymeren.ErrorLog("ログアウト時刻の書き込みに失敗しました。", False)
                    End If
                End If
            Catch ex As Exception
                ErrorHandler.ProcessError(ex, String.Empty, System.Reflection.MethodBase.GetCurrentMethod().Name & " ログアウト時間の設定でエラー発生")
            End Try

            Dim st As String = UtilSymeren.getStartPGNewVersion()
            ' The start program is updated only when the reported version differs from the stored
            ' one, and the new version is saved afterwards.
            If st <> Parameters.StartPGVersion Then
                UtilSymeren.SetStartPGInfo()
                UtilSymeren.StartVersionUp()
                Parameters.StartPGVersion = st
            End If

            Windows.Forms.Application.DoEvents()
            ' Messages keep pumping until LogBrowser finishes the exit log request, so End in
            ' Finally does not cut the request short.
            Do Until LogBrowser.IsBusy = False AndAlso LogBrowser.ReadyState = WebBrowserReadyState.Complete
                Windows.Forms.Application.DoEvents()
            Loop

        Catch ex As Exception
            ErrorHandler.ProcessError(ex, String.Empty, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        Finally
            ' End also runs after an exception, so the process terminates unless a child form
            ' cancelled the close.
            If initFormClosing = False Then End
        End Try
    End Sub


    ''' <summary>
    ''' Start-up sequence. Each fatal check shows a message and calls End. An exception anywhere,
    ''' including an unknown assembly name, goes to the outer Catch and skips the rest of init.
    ''' </summary>
    Private Sub init()
        Dim KosunoBugDebug As Boolean
        Try
            Dim args() As String = Environment.GetCommandLineArgs

            ' The first argument decides the mode. HIGER allows a normal start, VERUP updates and
            ' relaunches, BREAK opens the database repair dialog, and anything else, or no
            ' argument, refuses to start.
            If args.Length > 1 Then
                If args(1) = "HIGER" Then
                    KosunoBugDebug = True
                ElseIf args(1) = "VERUP" Then
                    ' Waits 5 seconds before the update begins, then starts the program matching
                    ' SystemName and ends this process.
                    System.Threading.Thread.Sleep(5000)
                    Dim stZIPName As String = "StSymeren2016.zip"
                    Dim strPG As String = "せど楽.exe"
                    If UtilSymeren.SystemName = 14 Then
                        stZIPName = "StSymerenFBA.zip"
                        strPG = "せど楽Ｍｋ－Ⅱ.exe"
                    End If

                    UtilSymeren.ZIPURL = UtilAzure.VendorUrl("https://www.seller-tools.example/symeren/version-up/") & stZIPName
                    UtilSymeren.OldStartPGName = ""
                    UtilSymeren.StartVersionUp()

                    Process.Start(strPG)

                    End

                ElseIf args(1) = "BREAK" Then
                    KosunoBugDebug = False
                    Dim isZenDataOutput As Boolean = UtilSymeren.MDB_ZendataOutput

                    With New frmMdbBreak
                        .blZenDataOutput = isZenDataOutput
                        .ShowDialog()
                    End With
                    End
                Else
                    KosunoBugDebug = False
                End If
            Else
                KosunoBugDebug = False
            End If

            If KosunoBugDebug = False Then
                MsgBox("直接起動することができません。", MsgBoxStyle.Exclamation, My.Application.Info.AssemblyName & "起動エラー")
                End
            End If

            Dim day As String
            day = Now.ToShortDateString

            Dim pat As String
            pat = "^[0-9]{4}/(0[1-9]|1[0-2])/(0[1-9]|[12][0-9]|3[01])$"

            ' The short date must look like 2021/07/01, with 10 characters and no parenthesised
            ' weekday, and the short time must not contain the character used in AM/PM markers.
            ' Backup folder names and the backup menu labels both rely on this format.
            If Not Regex.IsMatch(day, pat) OrElse Now.ToShortTimeString.Contains("午") OrElse day.Contains("(") OrElse day.Length <> 10 Then
                MsgBox("日付の表示が不適切です。右下の時計が、" & vbCrLf & vbCrLf &
                       "　16:59" & vbCrLf &
                       "2021/07/01" & vbCrLf & vbCrLf &
                       "の様に表示されるように設定してください。" & vbCrLf & vbCrLf &
                       "午前、午後、曜日が表示されていると正常動作しません" & vbCrLf & vbCrLf &
                       "せど楽を終了します。", MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, "せど楽　重要なメッセージ")
                ' Opens the regional settings control panel and waits up to 10000 ms before
                ' ending.
                Shell("c:\Windows\System32\control.exe intl.cpl", AppWinStyle.NormalFocus, True, 10000)
                End
            End If


            If My.Application.Info.AssemblyName = "sfb" Then
                UtilSymeren.SystemName = 14
                ' The query value is the current time to the second, so each request URL differs.
                PassURL = UtilAzure.VendorUrl("https://www.seller-tools.example/symeren/Users/SymerenFBA.txt?Date=") & Date.Now.ToString("yyyyMMddHHmmss")
                Dim myAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                PictureBox1.Image = New Bitmap(myAssembly.GetManifestResourceStream("Symeren.せど楽Mk-2.jpg"))
                PictureBox1.BackColor = Color.White

            ElseIf My.Application.Info.AssemblyName = "srk" Then
                UtilSymeren.SystemName = 18
                PassURL = UtilAzure.VendorUrl("https://www.seller-tools.example/symeren/Users/SymerenFBA.txt?Date=") & Date.Now.ToString("yyyyMMddHHmmss")
                Dim myAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                PictureBox1.Image = New Bitmap(myAssembly.GetManifestResourceStream("Symeren.せど楽Pro.png"))
                PictureBox1.BackColor = Color.White
            Else
                Throw New ApplicationException("AssemblyNameエラー")
            End If

            UtilAzure.MainFrm = Me
            Me.Text = UtilSymeren.getName()
            ' The database must sit next to the executable.
            If File.Exists(My.Application.Info.DirectoryPath.ToString & "\SymerenDatabase.mdb") Then
                UtilSymeren.SymerenFolder = My.Application.Info.DirectoryPath.ToString
            Else
                System.Windows.Forms.MessageBox.Show("SymerenDatabase.mdbファイルが見つかりませんので終了します。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
            End If

            ' The connection is closed before its ConnectionString is replaced, because an open
            ' OleDb connection rejects the change.
            If UtilSymeren.myConnection.State = ConnectionState.Open Then UtilSymeren.myConnection.Close()
            UtilSymeren.myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & UtilSymeren.SymerenFolder & "\SymerenDatabase.mdb"

            Try
                ' A failed or throwing quick check is only logged and reported; start-up
                ' continues.
                Dim chk As Boolean = UtilSymeren.MDB_Check100()
                If chk = False Then
                    UtilSymeren.ErrorLog("データベースが破損しています。", False)
                    RecieveMessage("起動時の簡易検査でデータベースに異常が見つかりました。")
                End If
            Catch ex As Exception
                UtilSymeren.ErrorLog("データベース簡易チェックにて例外が発生：" & ex.Message, False)
            End Try

            Parameters.Init()

            UtilSymeren.SellerID = Parameters.SellerID
            UtilSymeren.MWSAuthToken = Parameters.MWSAuthToken
            UtilSymeren.PasswordID = Parameters.PasswordID
            UtilSymeren.SpApiOAuthFlag = Parameters.SpApiOAuthFlag
            UtilSymeren.SpApiRefreshToken = Parameters.SpApiRefreshToken


            Parameters.Version = My.Application.Info.Version.ToString

            UtilSymeren.StartTime = Now

            ' A one-time reset: both FBA update times go back to 2010-01-01, and the flag stops
            ' this from running on later starts.
            If Not Parameters.isFBA_MWSUpdateClear Then
                Parameters.FBA_MWSUpdateTimeDataTorikomi = #1/1/2010#
                Parameters.FBA_MWSUpdateTimePriceChange = #1/1/2010#
                Parameters.isFBA_MWSUpdateClear = True
            End If

            ' Sets bit 0 of the status. Both quit paths clear this bit with the 1111111110 mask.
            ' Example: a status of 0 becomes 1.
            UtilSymeren.Mk2Status = UtilSymeren.Mk2Status Or Convert.ToInt32("0000000001", 2)

            ' When the usage period and message cannot be fetched one way, SetSiyouMessage is used
            ' as the fallback.
            If Not setSiyoMessageRam() Then
                UtilSymeren.ErrorLog("Ramでの使用期間・メッセージ取得に失敗しました。", False)
                SetSiyouMessage()
                RecieveMessage("S:マメで認証")
            End If

            RecieveMessage("S:認証終了")

            If isKeiyaku Then
                ' A contracted user whose end date is before today is sent to the purchase page,
                ' and the program ends.
                If SiyouKigen < Now.Date Then
                    MsgBox("使用期限が過ぎております。" & vbCrLf & vbCrLf & "こちらから、ご契約ください。",
                           MsgBoxStyle.Critical, "確認メッセージ")
                    Process.Start("https://www.seller-shop.example/purchase.html")
                    End
                End If
            End If

            If Not isKeiyaku Then
                ' kigen is the number of whole days from today to the end date. On the last day it
                ' is 0, which neither branch catches, so start-up goes on. A negative value,
                ' meaning the trial has expired, ends the program.
                Dim kigen As Integer = SiyouKigen.Subtract(Now.Date).Days
                If kigen > 0 Then
                    Select Case kigen
                        Case Is > 0
                            Dim stMSG As String
                            stMSG = "お試し期間終了まで、あと" & SiyouKigen.Subtract(Now.Date).Days & "日です。" & vbCrLf & vbCrLf &
                            "お試し期間中に十分な動作確認を行ったうえで" & vbCrLf &
                            "お試し期間終了までに契約をしてください。" & vbCrLf & vbCrLf &
                            "いますぐ正式契約をしますか？" & vbCrLf & vbCrLf &
                            "そのままお試しするなら「いいえ」を" & vbCrLf &
                            "契約するなら「はい」を押してください。" & vbCrLf & vbCrLf
                    End Select
                ElseIf kigen <> 0 Then
                    RecieveMessage("S:お試し期間が過ぎている " & UtilSymeren.getHDDSerialNo())
                    MsgBox("お試し期間が過ぎております。" & vbCrLf & vbCrLf & "こちらから、ご契約ください。",
                           MsgBoxStyle.Critical, "確認メッセージ")
                    Process.Start("https://www.seller-shop.example/purchase.html")
                    End
                End If
            End If

            If KojinMessage IsNot Nothing Then
                If KojinMessage.Length > 0 Then
                    KojinMessage = KojinMessage.Replace(";", vbCrLf)
                    MsgBox(KojinMessage, MsgBoxStyle.Information, "重要メッセージ")
                End If
            End If

            'SystemNameはsfbならば１４が入っている
            If UtilSymeren.isSelvotroSyuppinTool = True Then
                ' With the tool flag set, SystemName 14 gets a 30-minute interval and other
                ' systems get 0; without the flag, the interval is 120.
                UtilSymeren.SaitekikaKankakuMin = If(UtilSymeren.SystemName = 14, 30, 0)
                疾風からの取り込みToolStripMenuItem.Visible = True
            Else
                UtilSymeren.SaitekikaKankakuMin = 120
                疾風からの取り込みToolStripMenuItem.Visible = False
            End If
            Call setSymerenTusin()
            UtilSymeren.setVersionRam()

            Dim Messagestr As String
            Messagestr = UtilSymeren.GetPassMes()

            ' Uses the "prefix|text" form that SetText treats as a notice. An empty Messagestr
            ' therefore collapses the notice area.
            RecieveMessage("せど楽からのお知らせ|" & Messagestr)
            If System.IO.Directory.Exists(UtilSymeren.SymerenFolder & "\BackUp") Then
                Dim backupFiles() As String = System.IO.Directory.GetDirectories(UtilSymeren.SymerenFolder & "\BackUp")
                Array.Sort(backupFiles)
                Array.Reverse(backupFiles)
                Dim backupFileNo As Integer = 0
                ' Fills the first five backup menu entries, newest first, stopping at the first
                ' folder without BackupPrice.txt. Example: folder 20210701 with a file written at
                ' 16:59 gives "1: 2021/07/01 16:59" plus the restore text. Folder names must be at
                ' least 8 characters, and the menu must already hold 5 items.
                For Each backup As String In backupFiles
                    If System.IO.File.Exists(backup & "\BackupPrice.txt") Then
                        Dim aaa As DateTime = File.GetLastWriteTime(backup & "\BackupPrice.txt")
                        Dim path As String = System.IO.Path.GetFileName(backup)
                        BackupPriceToolStripMenuItem.DropDownItems(backupFileNo).Text = (backupFileNo + 1) & ": " & path.Substring(0, 4) & "/" & path.Substring(4, 2) & "/" & path.Substring(6, 2) & " " & aaa.ToShortTimeString & "　の価格に戻す。"
                        backupFileNo += 1
                        If backupFileNo > 4 Then Exit For
                    Else
                        Exit For
                    End If
                Next
            End If

            UtilSymeren.SouryouBook = Parameters.SouryouBook
            UtilSymeren.SouryouMusic = Parameters.SouryouMusic
            UtilSymeren.SouryouDVD = Parameters.SouryouDVD
            UtilSymeren.SouryouVideo = Parameters.SouryouVideo
            Call VersionUpSymeren()

            OperationLog("初期化時 SpApiOAuthFlag:" & Parameters.SpApiOAuthFlag)
        Catch ex As Exception
            ErrorHandler.ProcessError(ex, _errorShowString, System.Reflection.MethodBase.GetCurrentMethod().Name & " エラー発生")
        End Try
    End Sub

End Class
End Namespace
