' Handlers for the main form's buttons, menu items and logo image. The stock and price buttons and
' the upload-status item check the SP-API flag first. They then reuse the form held in a field
' while it is non-Nothing, or create and show a new one. Other items open web pages, documents or
' the error log through the shell, and one writes the whole goods table to a tab-separated
' Shift_JIS text file. Backup and restore copy the database and report files between the working
' folder and a chosen folder, and backup records its time under ExecID 4 in exemanage. All
' exceptions go to ProcessError with the handler's own method name.
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Text
Imports System.Windows.Forms
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports VBReport
Imports System.Net.Mail
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Reflection
Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the stock window, or brings back the one already open, after the SP-API setting has
    ''' been confirmed.
    ''' </summary>
    Private Sub btnStockManage_Click(sender As Object, e As EventArgs) Handles btnStockManage.Click
        Try
            Cursor = Cursors.WaitCursor

            ' With SP-API not set, answering Yes goes to the settings handler. Either answer then
            ' leaves without opening the window, and the Finally block still restores the cursor.
            If Parameters.isSPAPI = False Then
                If MsgBoxResult.Yes = MsgBox("先に、情報設定のSP-API設定を完了してください。" & vbCrLf &
                                             "価格最適化を終了してSP-API設定を行いますか？", vbYesNo, "SP-API確認メッセージ") Then
                    btnEnvironment_Click(sender, e)
                End If
                Exit Sub
            End If

            ' An existing instance is restored from minimized, moved to the top-left corner and
            ' focused, so a second copy is never created while the field holds one.
            If KensakuFrm IsNot Nothing Then
                If KensakuFrm.WindowState = FormWindowState.Minimized Then
                    KensakuFrm.WindowState = FormWindowState.Normal
                End If
                KensakuFrm.StartPosition = FormStartPosition.Manual
                KensakuFrm.DesktopLocation = New System.Drawing.Point(0, 0)
                KensakuFrm.Focus()
            Else
                ' The form gets this main form as its constructor argument, and Windows picks
                ' where it first appears.
                KensakuFrm = New frmKensaku(Me)
                KensakuFrm.StartPosition = FormStartPosition.WindowsDefaultLocation
                KensakuFrm.Show()
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same SP-API guard and single-instance pattern as the stock button, but for the
    ''' price-change window.
    ''' </summary>
    Private Sub btnChangPrice_Click(sender As Object, e As EventArgs) Handles btnChangPrice.Click
        Try
            Cursor = Cursors.WaitCursor

            If Parameters.isSPAPI = False Then
                If MsgBoxResult.Yes = MsgBox("先に、情報設定のSP-API設定を完了してください。" & vbCrLf &
                                             "価格最適化を終了してSP-API設定を行いますか？", vbYesNo, "SP-API確認メッセージ") Then
                    btnEnvironment_Click(sender, e)
                End If
                Exit Sub
            End If

            ' Unlike the stock window, a window already in Normal state is maximized here. A
            ' minimized one only goes back to Normal, so it takes two clicks to reach maximized.
            If PriceChgFrm IsNot Nothing Then
                If PriceChgFrm.WindowState = FormWindowState.Minimized Then
                    PriceChgFrm.WindowState = FormWindowState.Normal
                ElseIf PriceChgFrm.WindowState = FormWindowState.Normal Then
                    PriceChgFrm.WindowState = FormWindowState.Maximized
                End If

                PriceChgFrm.StartPosition = FormStartPosition.Manual
                PriceChgFrm.DesktopLocation = New System.Drawing.Point(0, 0)
                PriceChgFrm.Focus()
            Else
                PriceChgFrm = New frmPriceChgMWS(Me)
                PriceChgFrm.Show()
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Upload-status window under the same SP-API guard; an open one is only focused, and no wait
    ''' cursor is set.
    ''' </summary>
    Private Sub アップロード状況ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles アップロード状況ToolStripMenuItem.Click
        Try
            If Parameters.isSPAPI = False Then
                If MsgBoxResult.Yes = MsgBox("先に、情報設定のSP-API設定を完了してください。" & vbCrLf &
                                              "SP-API設定を行いますか？", vbYesNo, "SP-API確認メッセージ") Then
                    btnEnvironment_Click(sender, e)
                End If
                Exit Sub
            End If

            ' Reuses the window held in the field rather than opening a duplicate.
            If MWSUploadStatusFrm IsNot Nothing Then
                MWSUploadStatusFrm.Focus()
            Else
                MWSUploadStatusFrm = New frmMWSUploadStatus(Me)
                MWSUploadStatusFrm.Show()
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub
    ''' <summary>
    ''' Monthly report window; it needs no SP-API check and otherwise follows the same
    ''' reuse-or-create pattern.
    ''' </summary>
    Private Sub 月次レポートToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 月次レポートToolStripMenuItem.Click
        Try
            Cursor = Cursors.WaitCursor
            If MonthryReporFrm IsNot Nothing Then
                MonthryReporFrm.Focus()
            Else
                MonthryReporFrm = New frmMonthlyReport(Me)
                MonthryReporFrm.Show()
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The three link items and the logo hand a URL to Process.Start, so the default browser opens
    ''' it. A failure to launch goes to ProcessError.
    ''' </summary>
    Private Sub AmazonToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AmazonToolStripMenuItem.Click
        Try
            Process.Start("https://sellercentral-japan.amazon.com/gp/homepage.html")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    Private Sub AmazonToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AmazonToolStripMenuItem1.Click
        Try
            Process.Start("https://www.amazon.co.jp/")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    Private Sub AucfunToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AucfunToolStripMenuItem.Click
        Try
            Process.Start("https://aucfan.com/")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the About box modally, so the main form waits until it is closed.
    ''' </summary>
    Private Sub バージョン情報ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles バージョン情報ToolStripMenuItem.Click
        Try
            Dim aboutBox As AboutBox1 = New AboutBox1()
            aboutBox.ShowDialog()
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Both manual items open PDF documents by URL through the shell.
    ''' </summary>
    Private Sub マニュアルToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles マニュアルToolStripMenuItem.Click
        Try
            Process.Start("https://www.vendor.example/Manual/ProManual.pdf")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    Private Sub インストールマニュアルToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles インストールマニュアルToolStripMenuItem.Click
        Try
            Process.Start("https://www.vendor.example/Manual/ProInstallManual.pdf")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' The log is looked for next to the executable. If it is missing, nothing happens and no
    ''' message is shown.
    ''' </summary>
    Private Sub エラーログToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles エラーログToolStripMenuItem.Click
        Try
            Dim errorLog As String = My.Application.Info.DirectoryPath & "\" & "ErrorLog.txt"
            If My.Computer.FileSystem.FileExists(errorLog) = True Then
                Process.Start(errorLog)
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Writes every goods row to a tab-separated text file with one header line. The writer is
    ''' declared outside Try so that Finally can close it on any failure.
    ''' </summary>
    Private Sub 全商品データ出力ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 商品データ全出力ToolStripMenuItem.Click
        Dim sw As IO.StreamWriter = Nothing
        Try
            ' An empty string from SaveFileName means the dialog was cancelled, and the export
            ' stops before the database is read.
            Dim fn As String = SaveFileName()
            If fn = "" Then
                MessageBox.Show("ファイル名が入力されていません。処理を中止します。", "確認メッセージ",
                MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
            ' A Nothing result is treated as "no data" and leads to the message in the Else
            ' branch.
            Dim ds As DataSet = ReadDB("Select goods.* FROM goods", "goods")
            ' The file is overwritten rather than appended, and is encoded in code page 932
            ' (Shift_JIS) so the Japanese headers and values stay readable.
            sw = New IO.StreamWriter(fn, False, System.Text.Encoding.GetEncoding(932))
            Dim flg As Boolean

            ' The header has 28 fixed columns, plus a 29th when a ship group is configured. The
            ' data rows below must keep exactly this order.
            If ds IsNot Nothing Then
                '列名
                sw.Write("商品ID" & vbTab)
                sw.Write("タイトル" & vbTab)
                sw.Write("ＳＫＵ" & vbTab)
                sw.Write("出品日" & vbTab)
                sw.Write("仕入価格" & vbTab)
                sw.Write("現在価格" & vbTab)
                sw.Write("出品価格" & vbTab)
                sw.Write("出品時ランキング" & vbTab)
                sw.Write("現在ランキング" & vbTab)
                sw.Write("コンディション" & vbTab)
                sw.Write("コメント" & vbTab)
                sw.Write("プロダクトID(ASIN)" & vbTab)
                sw.Write("海外発送" & vbTab)
                sw.Write("プロダクトIDタイプ" & vbTab)
                sw.Write("価格最適化" & vbTab)
                sw.Write("数量" & vbTab)
                sw.Write("下限価格" & vbTab)
                sw.Write("上限価格" & vbTab)
                sw.Write("FBA" & vbTab)
                sw.Write("FNSKU" & vbTab)
                sw.Write("販売日" & vbTab)
                sw.Write("注文ID" & vbTab)
                sw.Write("顧客ID" & vbTab)
                sw.Write("販売価格" & vbTab)
                sw.Write("販売数" & vbTab)
                sw.Write("送料" & vbTab)
                sw.Write("カテゴリー" & vbTab)
                sw.Write("前回オンリー１か" & vbTab)
                ' The flag is set once here, so every data row adds the ship-group column only
                ' when the header also has it.
                If Parameters.ShipGroup <> "" Then
                    flg = True
                    sw.Write("配送グループ" & vbTab)
                End If

                sw.WriteLine()
                ' Each DataRow is wrapped in a Goods object, and the fields are read through its
                ' properties and getYobi keys.
                For Each dr As DataRow In ds.Tables(0).Rows
                    Dim g As Goods = New Goods(dr)
                    ' Tabs and line breaks are stripped so one record stays on one line and in its
                    ' own column. For example, "a<TAB>b<CR><LF>c" becomes "abc". CR+LF is removed
                    ' before the lone LF and CR.
                    Dim comment As String = g.Comment.Replace(vbTab, "")
                    comment = comment.Replace(vbCrLf, "")
                    comment = comment.Replace(vbLf, "")
                    comment = comment.Replace(vbCr, "")

                    sw.Write(g.GoodsID & vbTab)
                    sw.Write(Replace(g.Title, vbLf, "") & vbTab)
                    sw.Write(g.SKU & vbTab)
                    sw.Write(g.ExhibitDate & vbTab)
                    sw.Write(g.PurchasePrice & vbTab)
                    sw.Write(g.CurrentPrice & vbTab)
                    sw.Write(g.ExhibitPrice & vbTab)
                    sw.Write(g.ExhibitRanking & vbTab)
                    sw.Write(g.CurrentRanking & vbTab)
                    sw.Write(g.Condition & vbTab)
                    sw.Write(comment & vbTab)
                    sw.Write(g.ProductId & vbTab)
                    sw.Write(g.OverSeaShip & vbTab)
                    sw.Write(g.ProductIdType & vbTab)
                    ' The flag is inverted into text: NotPriceChange True writes "しない", False
                    ' writes "する".
                    sw.Write(IIf(g.NotPriceChange, "しない", "する") & vbTab)
                    sw.Write(g.Quantity & vbTab)
                    sw.Write(g.LowPrice & vbTab)
                    sw.Write(g.HighPrice & vbTab)
                    sw.Write(g.Media & vbTab)
                    sw.Write(g.getYobi("FNSKU") & vbTab)
                    ' Date.MinValue marks an empty sale date and is written as a blank cell
                    ' instead of the minimum date.
                    sw.Write(IIf(g.PurchaseDay = Date.MinValue, "", g.PurchaseDay.ToShortDateString) & vbTab)
                    sw.Write(g.getYobi("OrderGoodsID") & vbTab)
                    sw.Write(g.CustomerID & vbTab)
                    sw.Write(g.SalesPrice & vbTab)
                    sw.Write(g.SalesCount & vbTab)
                    sw.Write(g.getYobi("ShippingPrice") & vbTab)
                    sw.Write(g.getYobi("Category") & vbTab)
                    ' Only the exact string "True" gives "はい"; any other value, including empty,
                    ' gives "いいえ".
                    sw.Write(IIf(g.getYobi("isOnlyOne") = "True", "はい", "いいえ") & vbTab)
                    ' Keeps the row's column count equal to the header's.
                    If flg Then
                        sw.Write(g.getYobi("ShipGroup") & vbTab)
                    End If
                    sw.WriteLine()
                Next
                ' The writer is closed here, before the success message, so the file is complete
                ' when the user reads the path. Finally closes it again.
                sw.Close()
                ds.Dispose()
                ds = Nothing

                MessageBox.Show("ファイルエクスポート処理が完了しました。" & vbCrLf &
                                "　　出力されたファイルは、以下のディレクトリーに保存しました。" & vbCrLf &
                                "    【" & fn & " 】", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("出力するデータがせど楽に存在しません。", "確認メッセージ",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        Finally
            ' Covers the early exits and exceptions, where the close above never ran.
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub
    ''' <summary>
    ''' テキスト保存先を指定する
    ''' </summary>
    ''' <returns>保存先フルパス</returns>
    Private Function SaveFileName() As String
        ' The filter list offers txt and all files. Index 2 selects "All files", so the suggested
        ' .xls name is kept unchanged.
        Dim sfd As SaveFileDialog = New SaveFileDialog()
        sfd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        sfd.FilterIndex = 2
        sfd.RestoreDirectory = True
        sfd.FileName = "全商品データ.xls"
        sfd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
        ' Any result other than OK, including closing the dialog, returns an empty string, which
        ' the caller treats as cancel.
        If sfd.ShowDialog() = DialogResult.OK Then
            Return sfd.FileName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Copies the database and report into a folder the user picks, then records the backup time.
    ''' </summary>
    Private Sub バックアップToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles バックアップToolStripMenuItem.Click
        Try
            ' When this check returns False, a modal form is shown with the result of
            ' MDB_ZendataOutput, and the End statement after it terminates the whole application.
            ' No copy is made in that case.
            If Mdb_BreakHantei() = False Then
                Dim blZen As Boolean = MDB_ZendataOutput()
                Dim frm As frmMdbBreak = New frmMdbBreak
                frm.blZenDataOutput = blZen
                frm.ShowDialog()
                End
            End If

            ' The default BackUp subfolder is created first so the dialog can start inside it.
            Dim fbdlg As FolderBrowserDialog = New FolderBrowserDialog
            If Directory.Exists(SymerenFolder & "\BackUp") <> True Then
                Directory.CreateDirectory(SymerenFolder & "\BackUp")
            End If
            fbdlg.SelectedPath = SymerenFolder & "\BackUp"
            fbdlg.Description = "保存する場所(フォルダ)を指定してください"
            If fbdlg.ShowDialog() = DialogResult.OK Then
                Dim selectFolder As String = fbdlg.SelectedPath
                Dim mdbFileName As String
                Dim repFileName As String
                mdbFileName = SymerenFolder & "\SymerenDataBase.mdb"
                repFileName = SymerenFolder & "\SymerenReport.xls"
                ' Both copies overwrite files of the same name in the target folder.
                File.Copy(mdbFileName, selectFolder & "\SymerenDataBase.mdb", True)
                File.Copy(repFileName, selectFolder & "\SymerenReport.xls", True)
                ' The restore prompt shows this file's creation time to identify the backup, so
                ' stamping it with the current time makes that prompt show when the copy was made.
                File.SetCreationTime(selectFolder & "\SymerenDataBase.mdb", Now())

                RecieveMessage("メニューからの手動バックアップが完了しました。")
                MsgBox("バックアップが完了しました。")

                ErrorLog("メニューからの手動バックアップが完了しました。", False)
                ' ExecID 4 holds the time of the last manual backup.
                Dim sql As String = "SELECT * FROM exemanage WHERE ExecID = 4"
                Dim tableName As String = "exemanage"
                Dim ds As DataSet = ReadDB(sql, tableName)
                ' A Nothing result is taken to mean no row exists yet, so one is inserted;
                ' otherwise the existing row's time is updated. Both write the time as yyyy/MM/dd
                ' HH:mm:ss text.
                If ds Is Nothing Then
                    WriteDB("INSERT INTO exemanage (ExecID, ExecTime) VALUES (4,'" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "')")
                Else
                    WriteDB("UPDATE exemanage SET ExecTime = '" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "' WHERE ExecID = 4")
                End If
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Copies a database and, if present, a report from a chosen folder back into the working
    ''' folder, after confirmation.
    ''' </summary>
    Private Sub リストアToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles リストアToolStripMenuItem.Click
        Try
            Dim selectFolder As String
            Dim mdbFileName As String
            Dim repFileName As String
            Dim fbdlg As FolderBrowserDialog = New FolderBrowserDialog

            fbdlg.SelectedPath = SymerenFolder & "\BackUp"
            fbdlg.Description = "バックアップした場所(フォルダ)を指定してください"
            ' The new-folder button is hidden because the source folder must already hold a
            ' backup.
            fbdlg.ShowNewFolderButton = False
            If fbdlg.ShowDialog() = DialogResult.OK Then
                selectFolder = fbdlg.SelectedPath
                mdbFileName = SymerenFolder & "\SymerenDatabase.mdb"
                repFileName = SymerenFolder & "\SymerenReport.xls"
                ' Only the database file is required. Without it nothing is copied and a not-found
                ' message is shown.
                If File.Exists(selectFolder & "\SymerenDataBase.mdb") = True Then
                    If MsgBox(File.GetCreationTime(selectFolder & "\SymerenDataBase.mdb") & "に戻しますか？", vbOKCancel, "確認メッセージ") = MsgBoxResult.Ok Then
                        ' The creation time is captured here, before the copy, for the completion
                        ' message. It is the same time shown in the confirmation prompt.
                        Dim restoreText As String = File.GetCreationTime(selectFolder & "\SymerenDataBase.mdb")
                        File.Copy(selectFolder & "\SymerenDataBase.mdb", mdbFileName, True) 'mdbの復元
                        If File.Exists(selectFolder & "\SymerenReport.xls") = True Then
                            File.Copy(selectFolder & "\SymerenReport.xls", repFileName, True) 'xlsの復元
                        End If
                        ' Parameters are reloaded after the files are replaced. If the restored
                        ' settings have an empty SellerID, the SellerID value in scope is put back
                        ' so that it is not lost.
                        Parameters.Init()
                        ' Other settings are not refreshed in the open forms, which is why the
                        ' message asks for a restart.
                        If Parameters.SellerID = "" Then
                            Parameters.SellerID = SellerID
                        End If
                        RecieveMessage("S:リストアが完了しました。" & restoreText)
                        MsgBox("リストアが完了しました。;;せど楽を再起動してください。;;再起動しないと各種項目は更新されません。".Replace(";", vbCrLf), MsgBoxStyle.OkOnly, "せど楽　リストア")
                    Else
                        Exit Sub
                    End If
                Else
                    MsgBox("バックアップファイルが見つかりません。", MsgBoxStyle.OkOnly, "せど楽　リストア")
                End If
            End If
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the folder-change dialog modally and does nothing further here.
    ''' </summary>
    Private Sub せど楽フォルダ変更ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Symerenフォルダ変更ToolStripMenuItem.Click
        Try
            Dim frm As frmChangeSymerenFolder = New frmChangeSymerenFolder()
            frm.ShowDialog()
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' Declared without a Handles clause, so no control event is wired to it in this code.
    ''' </summary>
    Private Sub TestToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            Dim frm As frmAmtsToSymeren = New frmAmtsToSymeren()
            frm.Show()
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Try
            Process.Start("https://www.vendor.example/")
        Catch ex As Exception
            ProcessError(ex, _errorShowString, MethodBase.GetCurrentMethod.Name & " エラー発生")
        End Try
    End Sub

    ''' <summary>
    ''' The hand cursor over the logo signals that it is clickable; MouseLeave puts back the default
    ''' cursor.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        Cursor = Cursors.Hand
    End Sub

    Private Sub PictureBox1_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox1.MouseLeave
        Cursor = Cursors.Default
    End Sub

End Class
End Namespace
