' Exports the grid's goods as a tab-separated file on the desktop, checks the licence against a
' database and a downloaded list, wires the menu items, and imports goods from received mail. The
' two licence routines both set isKeiyaku, UtilSymeren.isSelvotroSyuppinTool and KojinMessage, so
' whichever runs last decides those values. Mail import drives the same path as manual entry: it
' selects a comment tab, puts an ASIN in txtInput and calls btnTuika_Click. ExportFile and the
' price check both assume grid row indexes line up with datasource.List.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Text.RegularExpressions
Imports VBReport
Imports System.Net.Http
Imports System.Net
Imports Common
Imports System.Text.Json
Imports System.Text.Json.Nodes
Namespace Symeren
Partial Public Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' エクスポート
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExportFile()

        ' The file always goes to the current user's desktop folder.
        Dim deskName As String
        deskName = My.Computer.FileSystem.SpecialDirectories.Desktop

        Dim fileName As String
        ' A timestamp down to the second keeps exports apart, but two exports in the same second
        ' overwrite each other because append is False. The content is tab-separated text even
        ' though it has an .xls extension.
        fileName = deskName & "\QuatetiaEntry_" & Format(Now, "yyyy-MM-dd_HH-mm-ss") & ".xls"

        ' Code page 932 writes Japanese text as Shift-JIS, not UTF-8.
        Dim sw As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.GetEncoding(932))

        Dim strwork As String

        For Each row As DataGridViewRow In dgvInputData.Rows

            ' Only rows whose input cell holds a value are exported.
            If row.Cells("入力").Value IsNot Nothing Then
                ' The grid row index is used directly as the list index, so both must stay in the
                ' same order.
                Dim info As SyuppinGoodsInfo = CType(datasource.List(row.Index), SyuppinGoodsInfo)

                ' Rows without goods data, without a ProductId, or with a current price of zero or
                ' below are skipped.
                If info.GD IsNot Nothing AndAlso info.GD.ProductId IsNot Nothing AndAlso info.GD.CurrentPrice > 0 Then

                    ' Each record has 20 columns in a fixed order set by these writes, and each
                    ' column, including the last, ends with a tab.
                    sw.Write(info.GD.Title & vbTab)
                    sw.Write(info.GD.SKU & vbTab)
                    ' The third column is the export date, not a stored date.
                    sw.Write(Format(Now, "yyyy/MM/dd") & vbTab)
                    sw.Write(info.GD.PurchasePrice & vbTab)
                    sw.Write(info.GD.CurrentPrice & vbTab)
                    sw.Write(info.GD.ExhibitPrice & vbTab)
                    sw.Write(info.GD.ExhibitRanking & vbTab)
                    sw.Write(info.GD.CurrentRanking & vbTab)
                    sw.Write(info.GD.Condition & vbTab)
                    sw.Write(info.GD.Comment & vbTab)
                    sw.Write(info.GD.ProductId & vbTab)
                    sw.Write(info.GD.OverSeaShip & vbTab)
                    sw.Write(info.GD.ProductIdType & vbTab)
                    sw.Write(info.GD.NotPriceChange & vbTab)
                    sw.Write(Format(info.GD.PriceUpDate, "yyyy/MM/dd") & vbTab)
                    sw.Write(info.GD.LowPrice & vbTab)
                    sw.Write(info.GD.HighPrice & vbTab)
                    ' Line breaks in the Yobi text become "@" so a record stays on one line. For
                    ' example, "a" CRLF "b" is written as "a@b".
                    strwork = Replace(info.GD.Yobi, vbCrLf, "@")
                    sw.Write(strwork & vbTab)

                    ' In FBA mode the quantity column is always written as 0.
                    If isFBA Then
                        sw.Write("0" & vbTab)
                    Else
                        sw.Write(info.GD.Quantity & vbTab)
                    End If
                    sw.Write(info.GD.Media & vbTab)
                    sw.WriteLine()
                End If
            End If
        Next

        ' Close flushes the buffered text to disk. Until it runs, the file may be incomplete.
        sw.Close()

    End Sub


    ''' <summary>
    ''' メモリー上で認証を試みる。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function setSiyoMessageRam() As Boolean
        ' Any exception, including a DBNull Message that cannot convert to String, makes the check
        ' return False.
        Try
            Dim HDDSerial As String = UtilSymeren.getHDDSerialNo
            Dim SellerID As String = UtilSymeren.SellerID

            Dim dsPass As DataSet

            ' Single quotes in the serial are doubled so they stay inside the SQL string literal.
            Dim sql = "SELECT * FROM Password WHERE Password='" & Replace(HDDSerial, "'", "''") & "'"

            Dim table = "Password"
            dsPass = UtilSymeren.ReadDBRam(sql, table)

            If dsPass IsNot Nothing Then
                If dsPass.Tables(table).Rows.Count > 0 Then
                    For Each SQLrow As DataRow In dsPass.Tables(table).Rows

                        ' A row counts only when its product name contains the marker and its
                        ' trimmed password and seller ID both equal the local values. The first
                        ' such row wins.
                        If SQLrow("ShouhinMei").ToString().Contains("疾風（単体）") AndAlso SQLrow("Password").ToString().Trim() = HDDSerial AndAlso SQLrow("SellerID").ToString().Trim() = SellerID Then

                            Dim ShouhinMei As String = CType(SQLrow("ShouhinMei"), String)
                            UtilSymeren.isSelvotroSyuppinTool = True

                            If IsDBNull(SQLrow("isKeiyaku")) = False Then
                                isKeiyaku = CType(SQLrow("isKeiyaku"), Boolean)
                            End If

                            ' When the expiry date is null or not a date, a fixed early date is
                            ' stored instead, so any later expiry comparison sees it as expired.
                            If IsDBNull(SQLrow("kigen")) = False AndAlso IsDate(SQLrow("kigen")) Then
                                SiyouKigen = CType(SQLrow("kigen"), DateTime)
                            Else
                                SiyouKigen = #1/1/1900#
                            End If

                            KojinMessage = CType(SQLrow("Message"), String)


                            If IsDBNull(SQLrow("UserID")) = False AndAlso IsNumeric(SQLrow("UserID")) Then
                                Parameters.UserID = CType(SQLrow("UserID"), Integer)
                            End If

                            ' A missing PasswordID is only logged. The check still succeeds.
                            If IsDBNull(SQLrow("PasswordID")) = False AndAlso IsNumeric(SQLrow("PasswordID")) Then
                                Parameters.PasswordID = CType(SQLrow("PasswordID"), Integer)
                            Else
                                UtilSymeren.ErrorLog("PasswordIDを取得できず。", False)
                            End If

                            ' If no row matches, execution reaches the end of the function and VB
                            ' returns the Boolean default, False.
                            Return True
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' サーバーログイン処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSiyouMessage()

        Dim HDDSerial As String = UtilSymeren.getHDDSerialNo
        Dim SellerID As String = UtilSymeren.SellerID
        Dim LoginFile As String


        Dim errcou As Integer

TryAgain:
        Try
            ' Each retry creates a new WebClient.
            Dim WC As New System.Net.WebClient

            LoginFile = My.Application.Info.DirectoryPath & "\TempPass"
            ' The old temp file is removed so the file read below comes from this download.
            If System.IO.File.Exists(LoginFile) Then
                IO.File.Delete(LoginFile)
            End If

            WC.DownloadFile(PassURL, LoginFile)

        Catch ex As Exception
            ' A failed download is retried after 100 ms, up to 100 times (about ten seconds plus
            ' download time). After that the application ends.
            errcou += 1
            Thread.Sleep(100)
            'エラーとなってもメッセージポンプを回す
            Application.DoEvents()
            If errcou >= 100 Then
                MsgBox("ログインエラー　インターネットに接続できるか確認してください。" & vbCrLf & ex.ToString)
                End
            End If
            GoTo TryAgain
        End Try

        Dim wcInfo As String = My.Computer.FileSystem.ReadAllText(LoginFile, System.Text.Encoding.Default)

        ' An empty list aborts with an exception before any licence values change.
        If wcInfo.Trim() = "" Then
            Throw New ApplicationException("ログインファイルが空です")
        End If

        'テンポラリファイルを削除
        My.Computer.FileSystem.DeleteFile(LoginFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)


        Dim dsw() As String
        dsw = wcInfo.Split(vbCrLf)

        Dim work As String
        Dim sellerWork As String

        For Each work In dsw
            ' A line needs more than 10 comma-separated fields. Field 0 is decrypted and compared
            ' with the HDD serial, then field 3 with the seller ID. The first line matching both
            ' is used.
            If work.Split(",").Length > 10 AndAlso UtilSymeren.DecryptString(work.Split(",")(0).Trim()) = HDDSerial Then
                If UtilSymeren.DecryptString(work.Split(",")(3).Trim()) = SellerID Then
                    sellerWork = work
                    Exit For
                End If
            End If
        Next

        ' When no line matches, sellerWork stays Nothing and the current licence values are left
        ' unchanged.
        If sellerWork IsNot Nothing AndAlso sellerWork.Split(",").Length > 10 Then
            ' Fields 7, 8 and 10 are decrypted. Fields 7 and 8 must decrypt to text that CType can
            ' turn into a Boolean, such as "True" or "False".
            isKeiyaku = CType(UtilSymeren.DecryptString(sellerWork.Split(",")(7)), Boolean)
            UtilSymeren.isSelvotroSyuppinTool = CType(UtilSymeren.DecryptString(sellerWork.Split(",")(8)), Boolean)
            KojinMessage = UtilSymeren.DecryptString(sellerWork.Split(",")(10))
        End If
    End Sub

    Private Sub StartInit()
        Try
            ' The menu strip starts hidden.
            QuatetiaMenuStrip.Visible = False
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub アップロード確認ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles アップロード確認ToolStripMenuItem.Click

        Try

            ' The upload status window needs SP-API registration. Without it, the user is shown
            ' guidance and then the detail settings.
            If Parameters.isSPAPI Then
                ' One status window is kept and refocused instead of opening more.
                If MWSUploadStatusFrm IsNot Nothing Then
                    MWSUploadStatusFrm.Focus()
                Else
                    MWSUploadStatusFrm = New frmMWSUploadStatus(Me)
                    MWSUploadStatusFrm.Show()
                End If
            Else
                MsgBox("SP-API登録されていません。" & vbCrLf & "操作マニュアルの第０章を参考にSP-API登録を行ない、詳細設定でSP-API接続テストを行なってください。", Global.Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "確認メッセージ")
                btnSyousaiSettei_Click(sender, e)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try

    End Sub

    Private Sub 操作マニュアルToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 操作マニュアルToolStripMenuItem.Click
        Try
            ' Opens the manual with the shell's default handler.
            Process.Start("https://www.tool-support.example/Manual/ProManual.pdf")
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub バージョン情報ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles バージョン情報ToolStripMenuItem.Click
        Try
            Dim AboutBox As AboutBox1 = New AboutBox1()
            AboutBox.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub エラーログToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles エラーログToolStripMenuItem.Click
        Try
            Dim file As String
            file = My.Application.Info.DirectoryPath & "\ErrorLog.txt"
            ' Nothing happens when no error log has been written yet.
            If My.Computer.FileSystem.FileExists(file) Then
                ' The log opens in the program associated with .txt files.
                Process.Start(file)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try

    End Sub

    ''' <summary>
    ''' プライスチェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub プライスチェックToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            If dgvInputData.SelectedRows.Count = 0 Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            ' A selected index past the end of the list, such as the grid's new-row line, has no
            ' goods data behind it.
            If dgvInputData.SelectedRows(0).Index >= datasource.List.Count Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            Dim info As SyuppinGoodsInfo = CType(datasource.List(dgvInputData.SelectedRows(0).Index), SyuppinGoodsInfo)

            If info.ASIN Is Nothing OrElse info.ASIN.Trim.Length = 0 Then
                MsgBox("ASINが取得できていません。データ取得を実行してください", MsgBoxStyle.Information, "確認メッセージ")
            Else
                ' The trimmed ASIN is added to a query string and opened in the default browser.
                Process.Start("http://so-bank.jp/detail/?code=" & info.ASIN.Trim())
            End If

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' メール取込み
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnMailR_Click(sender As Object, e As EventArgs) Handles BtnMailR.Click
        Try
            ' A single space in the category box means no category is selected. The chosen
            ' category becomes the comment for unranked items below.
            Dim CategoryName = cmbGene.SelectedItem.ToString
            If CategoryName = " " Then
                MsgBox("カテゴリー未取得時選択カテゴリーが選択されていません", MsgBoxStyle.OkOnly, "確認メッセージ")
                Exit Sub
            End If

            If Parameters.QuatetiaMailAddress = "" OrElse Parameters.QuatetiaMailPassword = "" OrElse Parameters.QuatetiaPopServer = "" Then
                MsgBox("メール設定ができていません。" & vbCrLf & "設定後に受信してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                Exit Sub
            End If


            ' Cancel stops before any mail is fetched.
            If MsgBoxResult.Cancel = MsgBox("メール受信を開始しますか", MsgBoxStyle.OkCancel, "確認メッセージ") Then Exit Sub

            Cursor = Cursors.WaitCursor

            ' Each message is an array of fields. Index 0 is the date, 1 the ID, 3 the subject and
            ' 4 the body.
            Dim listMessage As List(Of String()) = UtilSymeren.getMail(0)
            Dim msgDate As DateTime
            Dim messageID As String
            Dim subject As String
            Dim body As String
            Dim work As String
            Dim HakaiOrder As String
            Dim HakaiOrderName As String = ""
            Dim HakaiComment As String
            Dim QuatetiaASINCode As String
            Dim QuatetiaComment As String
            Dim ErrDesc As String
            Dim msg2 As String
            Dim iNoHitCount As Integer
            ' The state variables below carry over from one body line to the next, and from one
            ' message to the next, until an item is finished and they are cleared.
            Dim gotError As Integer = 0
            Dim SyouhinCnt As Integer = 0
            Dim SyouhinCnt2 As Integer = 0
            Dim ComKubun As Integer = 0

            For Each msg As String() In listMessage
                ' Only messages whose subject contains the checker's result title are read.
                If msg.Length > 5 AndAlso msg(3).Contains("せど楽チェッカー　検索結果") Then
                    msgDate = msg(0)
                    messageID = msg(1)
                    work = msg(2)
                    subject = msg(3)
                    body = msg(4)
                    work = msg(5)
                    work = msg(6)

                    UtilSymeren.ErrorLog("Target ID:" & messageID & " Date:" & msgDate & " Subject:" & subject, False)


                    ComKubun = 0

                    For Each row As String In body.Split(vbCrLf)

                        Try
                            ' A line with "購入" but not "非購入" and exactly one colon gives the
                            ' condition after the colon. Each such line adds one to SyouhinCnt.
                            If row.Contains("購入") AndAlso row.Contains("非購入") = False AndAlso row.Split(":").Length = 2 Then
                                HakaiOrder = row.Split(":")(1).Trim()


                                ' New items get the suffix "・" and the name "新品". Used items get
                                ' "・Ｕ" and a one-character grade. An unknown condition clears
                                ' both, so the item is ignored.
                                Select Case HakaiOrder
                                    Case "新品"
                                        HakaiOrderName = "新品"
                                        HakaiComment = "・"

                                    Case "ほぼ新品"
                                        HakaiOrderName = "ほ"
                                        HakaiComment = "・Ｕ"

                                    Case "非常に良い"
                                        HakaiOrderName = "非"
                                        HakaiComment = "・Ｕ"

                                    Case "良い"
                                        HakaiOrderName = "良"
                                        HakaiComment = "・Ｕ"

                                    Case "可"
                                        HakaiOrderName = "可"
                                        HakaiComment = "・Ｕ"

                                    Case Else
                                        HakaiOrderName = ""
                                        HakaiComment = ""

                                End Select

                                SyouhinCnt += 1

                            End If

                            If HakaiOrderName <> "" AndAlso row.Contains("入力：") Then
                                ' The first four characters, the label, are dropped to leave the
                                ' ASIN. ComKubun then allows the comment to be read even though an
                                ' ASIN is now set.
                                QuatetiaASINCode = row.Substring(4).Trim
                                ComKubun = 1
                            End If

                            ' And binds tighter than Or, so this means "condition set and no ASIN
                            ' yet" or "condition set and ASIN from the input line", and in both
                            ' cases no comment yet. In VB an unassigned string compares equal to
                            ' "".
                            If (HakaiOrderName <> "" And QuatetiaASINCode = "" Or HakaiOrderName <> "" And ComKubun = 1) AndAlso QuatetiaComment = "" Then

                                Dim CpProductNamePattern As String = "位(.*)"
                                Dim CpProductNameRegex As New Regex(CpProductNamePattern,
                                    RegexOptions.IgnoreCase Or
                                    RegexOptions.Singleline)

                                Dim CpProductNameMatch As Match = CpProductNameRegex.Match(row)

                                If CpProductNameMatch.Success Then
                                    ' The character right after "位" is dropped, and so is
                                    ' everything from the next ")". For example, "12位(本)" gives
                                    ' "(本)", then "本)", then "本".
                                    QuatetiaComment = CpProductNameMatch.Groups(1).Value.Trim.Remove(0, 1)
                                    QuatetiaComment = QuatetiaComment.Trim(")")

                                    If QuatetiaComment.IndexOf(")") > 0 Then
                                        QuatetiaComment = QuatetiaComment.Substring(0, QuatetiaComment.IndexOf(")"))
                                    End If

                                End If

                                If row.Contains("ランクなし") Then
                                    QuatetiaComment = CategoryName

                                End If

                            End If

                            ' The first six characters are the "ASIN" label, so a line "ASIN: B0X"
                            ' gives "B0X".
                            If HakaiOrderName <> "" And QuatetiaASINCode = "" AndAlso row.Contains("ASIN") Then
                                QuatetiaASINCode = row.Substring(6).Trim

                            End If

                            ' With both ASIN and comment known, the tab title is comment + suffix
                            ' + grade. For example, "本" + "・Ｕ" + "良" gives "本・Ｕ良".
                            If QuatetiaASINCode <> "" And QuatetiaComment <> "" Then
                                iNoHitCount = 1
                                Dim SelectTab As TabPage
                                For Each tab As TabPage In tabComment.TabPages
                                    If tab.Text = QuatetiaComment & HakaiComment & HakaiOrderName Then
                                        SelectTab = tab
                                        iNoHitCount = 0
                                    End If
                                Next
                                ' When no tab has that title, the current tab stays selected. The
                                ' item is still added, and import stops once this message is
                                ' finished.
                                If iNoHitCount = 1 Then
                                    msg2 = QuatetiaASINCode & "は、カテゴリーまたはコンディション（" & QuatetiaComment & HakaiComment & HakaiOrderName & "）が未登録だったので、直前のコンディションが選択されました。"
                                    UtilSymeren.ErrorLog(msg2, False)
                                    gotError = 1
                                Else
                                    tabComment.SelectedTab = SelectTab
                                End If

                                txtInput.Text = (QuatetiaASINCode)
                                ' The item is added through the same handler as manual entry.
                                ' DoEvents lets the grid update before the next line.
                                btnTuika_Click(sender, e)
                                System.Windows.Forms.Application.DoEvents()

                                SyouhinCnt2 += 1
                                HakaiOrderName = ""
                                QuatetiaASINCode = ""
                                QuatetiaComment = ""
                            End If

                        Catch ex As Exception
                            ' A failing line is logged, its partial state is cleared, and the next
                            ' line is processed.
                            UtilSymeren.ErrorLog("コメントを取得できませんでした。[" & HakaiOrderName & "][" & QuatetiaASINCode & "][" & QuatetiaComment & "][" & ErrDesc & "]", False)
                            HakaiOrderName = ""
                            QuatetiaASINCode = ""
                            QuatetiaComment = ""
                            ErrDesc = ""
                            iNoHitCount = 1
                        End Try

                        ' The date and ID are rewritten after every body line, so they end up
                        ' holding the last message processed.
                        Parameters.QuatetiaReceivedDate = msgDate
                        Parameters.QuatetiaMessageID = messageID
                    Next
                End If
                If gotError = 1 Then
                    MsgBox(msg2 & vbCrLf & vbCrLf & "読み込み処理を中止します。", MsgBoxStyle.OkOnly, "確認メッセージ")
                    Exit Sub
                End If
            Next

            ' Fewer added items than purchase lines means some items were never completed, for
            ' example because no ASIN line was found.
            If SyouhinCnt2 < SyouhinCnt Then
                MsgBox(msg2 & vbCrLf & vbCrLf & "ASIN非表示などの理由により読み込みできない商品がありました。", MsgBoxStyle.OkOnly, "確認メッセージ")
            End If

            RaiseEvent Message("S:疾風メール" & SyouhinCnt2 & "件取得。")
            MsgBox("終了しました。", MsgBoxStyle.OkOnly, "確認メッセージ")

        Catch ex As Exception
            ErrorHandler.ProcessError(ex, "メール受信でエラーが発生しました。", "メール受信エラー")

        Finally
            ' The cursor is reset on every exit path, including early Exit Sub and errors.
            Cursor = Cursors.Default
        End Try

    End Sub


End Class
End Namespace
