' Shows the upload batch status of the configured seller account in a list view, and can save one
' batch's downloaded file to disk. On load and on refresh, AmazonUpLoadDisp sends an authenticated
' request, strips the wrapper tags, cuts the reply at each closing batch tag and passes each
' non-blank record to MakeList, which turns it into a seven-column row. GetErrFile gets a target
' path from SaveFileName, fetches the batch's file with the same credentials and writes it out.
' The owner form is kept so that closing this form clears the owner's reference to it.
Imports Symeren.DataBase
Imports System.Net
Imports System.IO
Imports System.Text

Namespace Symeren
Partial Public Class frmUpLadStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Owner form; the FormClosed handler dereferences it, so it must be set before the form
    ''' closes.
    ''' </summary>
    Private MainFrm As frmMain
    Private strGetFile As String

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' This constructor leaves MainFrm as Nothing, so setMain must be called before the form is
    ''' closed.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Use this overload when opening the form from the main form, so the close handler can reach
    ''' the owner.
    ''' </summary>
    Public Sub New(ByVal _MainFrm As frmMain)
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        MainFrm = _MainFrm

    End Sub
    Public Sub setMain(ByVal frmMain As frmMain)
        MainFrm = frmMain
    End Sub

    ''' <summary>
    ''' Fills lsvBatch from the server reply; it adds rows without clearing, so btnRefresh clears
    ''' the list first. Any failure, including one raised by MakeList, is shown to the user and then
    ''' closes the form.
    ''' </summary>
    Private Sub AmazonUpLoadDisp()
        Try
            '--- Amazon商品マスタアップロード
            Dim strURL As String = "https://vendornet.amazon.co.jp/exec/panama/seller-admin/catalog-upload/get-batches"
            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(strURL)

            '--- ヘッダーの設定
            req.Headers.Add("UploadFor", "Marketplace")
            req.Headers.Add("FileFormat", "TabDelimited")

            ' Basic authentication: "userid:password" is encoded with the system default code page
            ' and then Base64-encoded.
            Dim pwd As String = Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(dbEnvironment.Environment.OAMPUserID & ":" & dbEnvironment.Environment.OAMPPassWd))

            req.Headers.Add("Authorization", ("Basic " & pwd))

            ' Timeout is in milliseconds, so 600000 waits up to ten minutes for the server.
            req.Timeout = 600000

            '--- レスポンスの取得
            Dim strResult As String
            ' The response and reader are disposed even if reading fails, before the text is
            ' parsed.
            Using objres As System.Net.HttpWebResponse = CType(req.GetResponse(), System.Net.HttpWebResponse)
            Dim stream As System.IO.Stream = objres.GetResponseStream()
            Using sr As StreamReader = New System.IO.StreamReader(stream, System.Text.Encoding.Default)
            strResult = sr.ReadToEnd()
            sr.Close()
            stream.Close()
            End Using
            End Using

            '---Empty Tagの削除
            strResult = Replace(strResult, "<Batches>", "", 1, -1, vbTextCompare)
            strResult = Replace(strResult, "</Batches>", "", 1, -1, vbTextCompare)

            Dim strSplitData1() As String = Split(strResult, "</Batches>", , vbTextCompare)
            ' Each "</Batch>" ends one record; empty or whitespace-only pieces are skipped below,
            ' so they never reach MakeList.
            Dim strSplitData2() As String = Split(strSplitData1(0), "</Batch>", , vbTextCompare)
            Dim i As Integer
            For i = 0 To strSplitData2.Length - 1
                If strSplitData2(i).Trim() <> "" Then
                    ' MakeList returns Nothing for a finished record whose count is not numeric,
                    ' and such records are left out of the list.
                    If Not MakeList(strSplitData2, i) Is Nothing Then
                        lsvBatch.Items.Add(MakeList(strSplitData2, i))
                    End If
                End If
            Next

            lsvBatch.HoverSelection = True

        Catch exp As Exception
            ' The full exception text, including the stack trace, is shown to the user.
            MessageBox.Show("アップロード状況エラー。" & ControlChars.CrLf & "システムメッセージ【" & exp.ToString() & "】", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Error)

            '--- フォームのクローズ
            Me.Close()
        End Try
    End Sub

    Private Sub frmUpLadStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AmazonUpLoadDisp()
    End Sub

    '--- リスト項目の作成
    Private Function MakeList(ByVal strDiv() As String, ByVal intRecNo As Integer) As ListViewItem
        ' A record is split on single spaces; three tokens means a batch that has not finished,
        ' and any other count is read as a finished batch.
        Dim strData() As String = Split(Trim(strDiv(intRecNo)), " ", , vbTextCompare)
        Dim strBatchID As String
        Dim strStatus As String
        Dim strDate As String
        Dim strTime As String
        Dim strupCount As String
        Dim strWorning As String
        Dim strError As String
        Try
            '--- 未処理, 処理中の場合 
            If strData.Length = 3 Then
                ' Mid is 1-based, so starting at 16 drops the first 15 characters of the token and
                ' keeps the batch ID.
                strBatchID = Mid(Trim(strData(0)), 16)
                ' Characters from position 8 on are compared with "In"; only an exact match shows
                ' 処理中, and anything else shows 未処理.
                strStatus = CStr(IIf(Mid(strData(1), 8) = "In", "処理中", "未処理"))
                Return New ListViewItem(New String() {strBatchID, strStatus, "", "", "", "", ""})
                '--- 完了の場合
            Else
                ' For a finished record, tokens 0 to 7 are read, so a record with fewer than eight
                ' tokens raises an index error, which is rethrown below.
                strBatchID = Mid(strData(0), 16)
                ' Only "Done" shows 完了; any other status text falls back to 処理中.
                strStatus = CStr(IIf(Mid(strData(1), 8) = "Done", "完了", "処理中"))
                strDate = Mid(strData(2), 13)
                strTime = strData(3)
                ' Token 5 without its first 15 characters must be numeric, or the whole row is
                ' dropped.
                If IsNumeric(Mid(strData(5), 16)) Then
                    ' With "#,##0", 12345 shows as "12,345" and 0 as "0"; a value
                    ' beyond the Integer range makes CInt throw.
                    strupCount = Format(CInt(Mid(strData(5), 16)), "#,##0")
                Else
                    Return Nothing
                End If
                ' Warning and error values keep token 6 and token 7 from position 18 on, so the
                ' first 17 characters are dropped.
                strWorning = Mid(strData(6), 18)
                strError = Mid(strData(7), 18)
                Return New ListViewItem(New String() {strBatchID, strStatus, strDate, strTime, strupCount, strWorning, strError})
            End If
        Catch ex As Exception
            ' Every failure comes back as an ArgumentException carrying the original exception
            ' text, and the caller shows that text.
            Throw New ArgumentException(ex.ToString())
        End Try

    End Function

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Try
            '--- フォームのクローズ
            Me.Close()
        Catch exp As Exception
            '--- 例外が発生した時の処理
            MessageBox.Show(exp.ToString(), "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub frmUpLadStatus_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the owner's reference so that the main form no longer holds this closed instance.
        MainFrm.UpLoadStatusFrm = Nothing
    End Sub
    ''' <summary>
    ''' Saves the file for one batch ID; the user picks the path first, so no request is sent if the
    ''' dialog is cancelled.
    ''' </summary>
    Private Sub GetErrFile(ByVal strBatchID As String)
        Dim strFilePath As String
        Dim strResult As String
        Try
            strFilePath = SaveFileName()
            ' SaveFileName returns an empty string on cancel, which stops the download here.
            If strFilePath = "" Then
                MessageBox.Show("ファイル名が入力されていません。処理を中止します。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            '--- マウスカーソルを待機にする
            Me.Cursor = Cursors.WaitCursor

            Dim strURL As String = "https://vendornet.amazon.co.jp/exec/panama/seller-admin/download/quickfix"
            ' The batch is selected by the BatchID request header, and the credentials are the
            ' same as those used for the status list.
            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(strURL)

            '--- ヘッダーの設定
            req.Headers.Add("BatchID", strBatchID)

            Dim pwd As String = Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(dbEnvironment.Environment.OAMPUserID & ":" & dbEnvironment.Environment.OAMPPassWd))
            req.Headers.Add("Authorization", ("Basic " & pwd))

            Using objres As System.Net.HttpWebResponse =
               CType(req.GetResponse(), System.Net.HttpWebResponse)
            Dim stream As System.IO.Stream = objres.GetResponseStream()
            Using sr As StreamReader = New System.IO.StreamReader(stream, System.Text.Encoding.Default)
            strResult = sr.ReadToEnd()
            sr.Close()
            stream.Close()
            End Using
            End Using

            '--- ファイルの保存
            Using outStream As StreamWriter = New StreamWriter(strFilePath, False, System.Text.Encoding.GetEncoding(932))
            ' The file is written with code page 932 and overwrites any existing file, while the
            ' reply was read with the system default encoding.
            outStream.Write(strResult)
            outStream.Close()
            End Using

            '--- マウスカーソルを元に戻す
            Me.Cursor = Cursors.Default

            '--- 処理完了メッセージの表示
            MessageBox.Show("ファイル取得処理が完了しました。" & ControlChars.CrLf & _
                           "　　出力されたファイルは、以下のディレクトリーに保存しました。" & ControlChars.CrLf & _
                           "    【" & strFilePath & " 】", _
                            "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch exp As Exception
            '--- 例外が発生した時の処理
            MessageBox.Show("ファイル取得処理に不具合が発生しました。再度ファイル取得ボタンをクリックして取得して下さい。" & ControlChars.CrLf & _
                             "システムメッセージ【" & exp.ToString() & "】", _
                            "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Resets the cursor on failure as well, since an exception skips the reset above.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string when the dialog ends with any result other than
    ''' OK.
    ''' </summary>
    Private Function SaveFileName() As String
        Dim s As New SaveFileDialog
        Dim saveResult As DialogResult

        s.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 preselects "All files (*.*)".
        s.FilterIndex = 2
        s.RestoreDirectory = True

        saveResult = s.ShowDialog()
        If saveResult = DialogResult.OK Then
            Return s.FileName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The list is cleared before reloading, because AmazonUpLoadDisp only appends rows.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            '-- マウスカーソルを「待機」にする
            Me.Cursor = Cursors.WaitCursor

            '--- クリア
            lsvBatch.Items.Clear()

            '--- アップロード状況の取得
            AmazonUpLoadDisp()

        Catch exp As Exception
            '--- 例外が発生した時の処理
            MessageBox.Show(exp.ToString(), "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            '-- マウスカーソルを通常に戻す
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
End Namespace
