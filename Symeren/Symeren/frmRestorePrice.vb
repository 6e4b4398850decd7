' Restores saved prices from the backup folder under SymerenFolder named by frmMain.FolderName.
' The constructor shows when BackupPrice.txt was last written, and two toggle buttons choose the
' targets by switching their labels between "○" and "×". Button1_Click counts the records and asks
' for confirmation. It then uploads BackupPrice.txt and rewrites CurrentPrice in the goods table
' from BackupPrice_mk2.txt, or does just one of these. ActiveFlg is raised for the run so that
' FormClosing refuses to close. A normal close clears frmMain.RestorePriceFrm.
Namespace Symeren
Public Class frmRestorePrice
    ''' <summary>
    ''' True while a restore runs, from locking the toggles until the Finally clause. FormClosing
    ''' reads it to block closing.
    ''' </summary>
    Dim ActiveFlg As Boolean = False

    ''' <summary>
    ''' Button1_Click compares these label texts with "○" exactly, so the marker strings must stay
    ''' identical in both places.
    ''' </summary>
    Private Sub btnMk2_Click(sender As Object, e As EventArgs) Handles btnMk2.Click
        If lblMK2Updata.Text = "○" Then
            lblMK2Updata.Text = "×"
            lblMk2.Visible = False
        Else
            lblMK2Updata.Text = "○"
            lblMk2.Visible = True
        End If
    End Sub

    Private Sub btnAma_Click(sender As Object, e As EventArgs) Handles btnAma.Click
        If lblAmaUpdata.Text = "○" Then
            lblAmaUpdata.Text = "×"
            lblAma.Visible = False
        Else
            lblAmaUpdata.Text = "○"
            lblAma.Visible = True
        End If
    End Sub

    Sub New()

        InitializeComponent()

        ' If the file is missing, GetLastWriteTime returns a fixed placeholder time instead of
        ' throwing, so the label still shows a value.
        Dim d As Date = IO.File.GetLastWriteTime(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice.txt")

        Label3.Text = d.ToShortDateString & " " & d.ToShortTimeString & vbCrLf & "保存のファイル"

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim recCnt As Integer = 0

        If IO.File.Exists(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice.txt") Then

            ' The two backup files are expected to be created together. Differing creation times
            ' make the user explicitly answer Yes before continuing.
            Dim backupPriceTime As Date = IO.File.GetCreationTime(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice.txt")
            Dim backupPriceTimemk2 As Date = IO.File.GetCreationTime(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice_mk2.txt")

            If backupPriceTime <> backupPriceTimemk2 Then
                If MsgBoxResult.No = _
                 MsgBox("バックアップされた価格ファイルの日付が食い違います。" & vbCrLf & _
                        "編集されている可能性が高く、間違った価格になる可能性があります。" & vbCrLf & vbCrLf & _
                        "処理を強行しますか？", MsgBoxStyle.YesNo, "せど楽からのお知らせ") Then
                    Exit Sub
                End If
            End If

            Dim sr As New IO.StreamReader(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice.txt", System.Text.Encoding.GetEncoding("shift-jis"))

            ' Skips the header, so recCnt counts data rows only. A header plus 250 rows gives 250.
            sr.ReadLine()

            Do While sr.ReadLine IsNot Nothing
                recCnt += 1
                Application.DoEvents()
            Loop

            sr.Close()

            Dim message As String

            message = "処理内容確認" & vbCrLf & _
                                              IIf(lblAmaUpdata.Text = "○", "「Amazonへアップロードします。」", "") & _
                                              IIf(lblMK2Updata.Text = "○", "　「せど楽MK-IIへ書き込みます。」", "") & vbCrLf & vbCrLf

            ' "#,0" shows 12345 as "12,345" and a count of 0 as "0".
            message = message & "全部で " & recCnt.ToString("#,0") & "件の商品データを読み込みます。" & vbCrLf & _
            "1000件で約１分が作業の目安となりますが、パソコンの環境に左右されます。"

            message &= vbCrLf & vbCrLf & "作業を始めると中止する事が出来ません。作業を開始しますか？"

            If MsgBoxResult.No = _
                MsgBox(message, MsgBoxStyle.YesNo, "せど楽からのお知らせ") Then

                Exit Sub

            End If

        Else
            Exit Sub
        End If

        ' Locks the target choice so the labels read below cannot change during the run.
        btnAma.Enabled = False
        btnMk2.Enabled = False

        ActiveFlg = True
        Try

        btnClose.Visible = False

        Dim startDate As Date = Now
        Dim sp As TimeSpan
        Dim avg As Double

        If IO.File.Exists(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice.txt") Then

            If lblAmaUpdata.Text = "○" Then
                ' SpApiOAuthFlag picks the uploader. Each path passes its own spelling of the feed
                ' type, with or without the surrounding underscores.
                If SpApiOAuthFlag Then
                    'SP-API用のOAuthで処理する
                    ExcuteFileUploadSpApi(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice.txt", "POST_FLAT_FILE_PRICEANDQUANTITYONLY_UPDATE_DATA")
                Else
                    ExcuteFileUploadWmsApi(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice.txt", "_POST_FLAT_FILE_PRICEANDQUANTITYONLY_UPDATE_DATA_")
                End If
            End If

            ' Set whether or not this target was selected.
            btnAma.Text = "完了"

            ' The mk2 file is opened even when that target is "×", so it must exist. If opening
            ' throws, the Finally clause still clears ActiveFlg.
            Using sr2 As New IO.StreamReader(SymerenFolder & "\BackUp\" & frmMain.FolderName & "\BackupPrice_mk2.txt", System.Text.Encoding.GetEncoding("shift-jis"))

            Dim line As String
            Dim cnt As Integer = 0
            If lblMK2Updata.Text = "○" Then

                btnMk2.Text = "更新中"
                ' Discards the header line, matching the count done earlier.
                line = sr2.ReadLine
                Button1.Text = "更新中です。　中止は出来ません。"
                Button1.Enabled = False

                Do

                    line = sr2.ReadLine

                    If line Is Nothing Then Exit Do

                    ' Column 0 holds the GoodsId and column 1 the price. A row whose first column
                    ' is not an integer is skipped before cnt increments, so cnt can end below
                    ' recCnt.
                    Dim d() As String = line.Split(vbTab)

                    Dim goodsId As Long
                    If Not Long.TryParse(d(0).Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, goodsId) Then Continue Do

                    ' Doubling single quotes keeps the price inside the SQL string literal.
                    Dim sql As String = "Update goods Set [CurrentPrice] = '" & d(1).Trim.Replace("'", "''") & "'"

                    sql = sql & " Where [GoodsId] = " & goodsId.ToString(Globalization.CultureInfo.InvariantCulture)

                    ' Refreshes the status at cnt 0, 100, 200 and so on, not on every row.
                    If cnt Mod 100 = 0 Then

                        lblStatus.Text = cnt & " / " & recCnt & vbCrLf & _
                             "  SKU[" & d(0).Trim & "]  :  " & d(1).Trim & "円"

                        If cnt > 0 Then

                            ' Example: 120 seconds after 200 rows gives avg 0.6. With recCnt 1000
                            ' the estimate is 800 × 0.6 / 60 = 8 minutes. An estimate that rounds
                            ' to 0 is shown as under a minute.
                            sp = Now.Subtract(startDate)
                            avg = CInt(sp.TotalSeconds.ToString) / cnt
                            If CInt((recCnt - cnt) * avg / 60) = 0 Then
                                lblTime.Text = "残り作業時間　：　約 1分未満"
                            Else
                                lblTime.Text = "残り作業時間　：　約 " & CInt((recCnt - cnt) * avg / 60) & "分"
                            End If

                        End If

                    End If

                    cnt += 1
                    Application.DoEvents()

                    ' cnt is already incremented here, so the progress text counts rows before
                    ' this write.
                    WriteDB(sql)

                Loop

                sr2.Close()

                lblStatus.Text = "完了"
                lblTime.Text = "完了"

            End If
            End Using

            btnMk2.Text = "完了"

            Button1.Visible = False
            btnClose.Visible = True

            MsgBox("処理が完了しました。", MsgBoxStyle.ApplicationModal, "せど楽")

            Button1.Enabled = True

            ActiveFlg = False

        End If
        Finally
            ' Clears the flag even when an upload or database write throws, so the form can still
            ' close.
            ActiveFlg = False
        End Try

    End Sub

    Private Sub frmRestorePrice_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If ActiveFlg Then
            MsgBox("現在処理中です。処理が終わるまでお待ちください。", MsgBoxStyle.ApplicationModal, "せど楽　価格リストア")
            ' Cancelling keeps the form open until the restore finishes.
            e.Cancel = True
        Else
            ' Lets frmMain create a fresh instance the next time this form is needed.
            frmMain.RestorePriceFrm = Nothing
        End If

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
