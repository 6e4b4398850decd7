' Manages the settings for this form, which are stored as one tab-separated string in
' Parameters.SyuppinLimit, plus a list of codes loaded from a text file. Load splits the stored
' string into a type flag and six numeric fields, or fills in defaults when nothing is stored.
' FormClosed cleans and checks the same six boxes and writes them back in the same order, so Load
' and FormClosed must keep identical field positions. The import button fills
' UtilSymeren.SyuppinLimitList and a tab-joined copy in Parameters.SyuppinLimitList, and the
' export button writes that list to a text file on the desktop.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions ' 正規表現を使うためのライブラリ

Namespace Symeren
Public Class frmSyuppinLimit

    ''' <summary>
    ''' Fields are read by position: index 0 is the type flag, and indexes 1 to 6 fill the six text
    ''' boxes in the order FormClosed writes them.
    ''' </summary>
    Private Sub frmSyuppinLimit_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim str As String = Parameters.SyuppinLimit
        If str <> "" Then
            Dim ss = str.Split(vbTab)

            ' Only the exact text "Warning" selects the warning option; any other value, including
            ' "Stop", selects the stop option.
            If ss(0) = "Warning" Then
                rdoSyuppinLimitTypeWarning.Checked = True
            Else
                rdoSyuppinLimitTypeStop.Checked = True
            End If
            txtSyuppinLimitLowYen.Text = ss(1)
            txtSyuppinLimitBigLowYen.Text = ss(2)
            txtSyuppinLimitBigTotalLength.Text = ss(3)
            txtSyuppinLimitBigWeight.Text = ss(4)
            txtSyuppinLimitBigShortLength.Text = ss(5)
            txtSyuppinLimitBigLongLength.Text = ss(6)
        Else
            ' Nothing is stored yet, so the two yen limits start at 0 and the four size and weight
            ' limits start at 999999999.
            rdoSyuppinLimitTypeWarning.Checked = True
            txtSyuppinLimitLowYen.Text = "0"
            txtSyuppinLimitBigLowYen.Text = "0"
            txtSyuppinLimitBigTotalLength.Text = "999999999"
            txtSyuppinLimitBigWeight.Text = "999999999"
            txtSyuppinLimitBigShortLength.Text = "999999999"
            txtSyuppinLimitBigLongLength.Text = "999999999"
        End If

        ' The count comes from the in-memory list in UtilSymeren, not from the stored string.
        lblSyuppinLimitCount.Text = "登録件数 " + UtilSymeren.SyuppinLimitList.Count.ToString + " 件"

    End Sub

    Private Sub frmSyuppinLimit_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        ' Tab is the field separator, so a tab typed into a box would shift every later field when
        ' the string is split on the next load.
        txtSyuppinLimitLowYen.Text = txtSyuppinLimitLowYen.Text.Replace(vbTab, "")
        txtSyuppinLimitBigLowYen.Text = txtSyuppinLimitBigLowYen.Text.Replace(vbTab, "")
        txtSyuppinLimitBigTotalLength.Text = txtSyuppinLimitBigTotalLength.Text.Replace(vbTab, "")
        txtSyuppinLimitBigWeight.Text = txtSyuppinLimitBigWeight.Text.Replace(vbTab, "")
        txtSyuppinLimitBigShortLength.Text = txtSyuppinLimitBigShortLength.Text.Replace(vbTab, "")
        txtSyuppinLimitBigLongLength.Text = txtSyuppinLimitBigLongLength.Text.Replace(vbTab, "")

        Dim int_tmp As Integer
        ' The yen limits must parse as Integer, so text such as "12.5" or "abc" is replaced by
        ' "0".
        If Integer.TryParse(txtSyuppinLimitLowYen.Text, int_tmp) = False Then
            txtSyuppinLimitLowYen.Text = "0"
        End If
        If Integer.TryParse(txtSyuppinLimitBigLowYen.Text, int_tmp) = False Then
            txtSyuppinLimitBigLowYen.Text = "0"
        End If
        Dim db_tmp As Double
        ' The size and weight limits accept decimals, so "12.5" is kept, while unparsable text
        ' falls back to 999999999.
        If Double.TryParse(txtSyuppinLimitBigTotalLength.Text, db_tmp) = False Then
            txtSyuppinLimitBigTotalLength.Text = "999999999"
        End If
        If Double.TryParse(txtSyuppinLimitBigWeight.Text, db_tmp) = False Then
            txtSyuppinLimitBigWeight.Text = "999999999"
        End If
        If Double.TryParse(txtSyuppinLimitBigShortLength.Text, db_tmp) = False Then
            txtSyuppinLimitBigShortLength.Text = "999999999"
        End If
        If Double.TryParse(txtSyuppinLimitBigLongLength.Text, db_tmp) = False Then
            txtSyuppinLimitBigLongLength.Text = "999999999"
        End If

        Dim str As String = ""

        If rdoSyuppinLimitTypeWarning.Checked Then
            str += "Warning" & vbTab
        Else
            str += "Stop" & vbTab
        End If
        str += txtSyuppinLimitLowYen.Text & vbTab
        str += txtSyuppinLimitBigLowYen.Text & vbTab
        str += txtSyuppinLimitBigTotalLength.Text & vbTab
        str += txtSyuppinLimitBigWeight.Text & vbTab
        str += txtSyuppinLimitBigShortLength.Text & vbTab
        ' Every field, including the last, ends with a tab, so the saved string splits into eight
        ' parts; Load reads only indexes 0 to 6.
        str += txtSyuppinLimitBigLongLength.Text & vbTab

        Parameters.SyuppinLimit = str

End Sub

    ''' <summary>
    ''' Replaces the whole list with the codes found in the chosen file; an empty path from
    ''' SelectFileWindow means the user cancelled.
    ''' </summary>
    Private Sub btnGetASIN_Click(sender As Object, e As EventArgs) Handles btnGetASIN.Click

        ' 読み込むファイルの選択
        Dim fileName As String = SelectFileWindow()

        If fileName = "" Then
            Exit Sub
        End If

        Dim asinListString = ""

        Dim count As Integer = 0
        Dim line As String
        Dim objReader As StreamReader

        Try
            Me.Cursor = Cursors.WaitCursor
            btnGetASIN.Enabled = False

            ' ASINリストを読み込む
            objReader = New StreamReader(fileName, System.Text.Encoding.GetEncoding("shift-jis"))

            ' グローバルで保存していたデータをリセット
            UtilSymeren.SyuppinLimitList.Clear()

            ' CSVの内容を１行ずつ取得する
            ' メモリに読み込む(文字列へ変換する)のは１行分だけ
            line = objReader.ReadLine
            Do Until line Is Nothing

                If line <> "" Then
                    ' Only the first tab-separated field of each line is used; anything after the
                    ' first tab is ignored.
                    Dim buf() As String = line.Split(vbTab)

                    ' 英数字以外を除去
                    Dim r As New Regex("^[a-zA-Z0-9]+$")

                    ' A line is kept only if its first field is letters and digits alone and
                    ' exactly 10 characters long. For example, "B000ABC123" passes, but
                    ' "B000-ABC12" fails the pattern and "B000ABC12" fails the length check.
                    If r.IsMatch(buf(0)) = False Then
                        GoTo NEXT_LINE
                    End If
                    ' 10文字ではないならASINじゃないので除去
                    If buf(0).Length <> 10 Then
                        GoTo NEXT_LINE
                    End If
                    ' Duplicate codes are not filtered, so a code repeated in the file is added
                    ' once for each line.
                    UtilSymeren.SyuppinLimitList.Add(buf(0))
                    ' Builds the same list as one tab-joined string, with no leading tab before
                    ' the first code.
                    If asinListString <> "" Then
                        asinListString += vbTab + buf(0)
                    Else
                        asinListString = buf(0)
                    End If
                    count += 1
                End If
NEXT_LINE:
                line = objReader.ReadLine()
            Loop

            Parameters.SyuppinLimitList = asinListString

            ' ラベルに現在のASIN数を表示
            lblSyuppinLimitCount.Text = "登録件数 " + UtilSymeren.SyuppinLimitList.Count().ToString + " 件"

            ' The list was cleared first, so count matches the list size shown in the label.
            MsgBox("ファイルの読み込みが終わりました。" & vbCrLf & vbCrLf & "登録件数 " & count & "件", MsgBoxStyle.SystemModal)

        Catch ex As Exception
            ' ファイル操作してるとたまに「別のプロセスで使われてます」と出るので
            ' そのときに使いやすそうなメッセージ
            If ex.ToString.Contains("別のプロセスで使用されているため") Then
                ' Matches the framework's Japanese message for a file locked by another process
                ' and shows a shorter explanation instead; every error is still logged.
                MsgBox("ファイルが別のソフトで使われているため読み込めません。" & vbCr & "エクセルなどで開いている場合は閉じてください。")
            Else
                MsgBox(ex.ToString)
            End If
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            ' Closes the reader whether reading finished or failed, and restores the cursor and
            ' button.
            If (objReader IsNot Nothing) Then
                objReader.Close()
            End If
            Me.Cursor = Cursors.Default
            btnGetASIN.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Writes one code per line to a new file on the desktop.
    ''' </summary>
    Private Sub btnPutASIN_Click(sender As Object, e As EventArgs) Handles btnPutASIN.Click

        If UtilSymeren.SyuppinLimitList.Count = 0 Then
            MessageBox.Show("まだ禁止リストが登録されていません", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        Dim fileName As String = ""
        Dim objWriter As StreamWriter = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor
            btnPutASIN.Enabled = False

            ' The name includes the current time to the second, and append is False, so two
            ' exports in the same second write to the same file.
            fileName = "禁止リスト_" & Format(Now(), "yyyy-MM-dd_HH-mm-ss") & ".txt"

            ' Code page 932 is Shift-JIS, the same encoding the import reads, so an exported file
            ' can be loaded again.
            objWriter = New StreamWriter(My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & fileName, False, System.Text.Encoding.GetEncoding(932))

            For Each asin As String In UtilSymeren.SyuppinLimitList
                objWriter.WriteLine(asin)
            Next

            objWriter.Close()

            MessageBox.Show("デスクトップに禁止リストを作成しました" & vbCr & vbCr & "ファイル名：" & fileName, "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As IO.IOException
            ' Any IOException gets the file-in-use message and is not written to the error log.
            MsgBox("ファイルが別のソフトで使われているため書き込めません。" & vbCr & "エクセルなどで開いている場合は閉じてください。")
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            If (objWriter IsNot Nothing) Then
                objWriter.Close()
            End If
            Me.Cursor = Cursors.Default
            btnPutASIN.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string when the dialog is not closed with OK; the
    ''' import handler treats the empty string as a cancel.
    ''' </summary>
    Private Function SelectFileWindow() As String

        ' Fileダイアログオープン
        Dim cdlgFile As OpenFileDialog = New OpenFileDialog()
        ' [ファイルの場所]をカレントディレクトリにする
        cdlgFile.InitialDirectory = My.Application.Info.DirectoryPath + "\"
        ' ファイルの種類の絞り込み
        cdlgFile.Filter = "テキストファイル(*.txt;*.csv)|*.txt;*.csv|すべてのファイル(*.*)|*.*"
        ' ファイルの種類の初期値を1番目にする
        cdlgFile.FilterIndex = 0
        ' ダイアログのタイトル
        cdlgFile.Title = "開くファイルを選択してください"
        ' [ダイアログを閉じる前に現在のディレクトリを復元する]
        cdlgFile.RestoreDirectory = True
        ' ファイル名ボックスに指定されたファイルがない場合のエラー表示
        cdlgFile.CheckFileExists = True
        ' パスボックスに指定されたパスがない場合のエラー表示
        cdlgFile.CheckPathExists = True
        ' ダイアログボックス Open を表示する
        Dim result As DialogResult = cdlgFile.ShowDialog()

        If result = DialogResult.OK Then

        Else
            cdlgFile.FileName = ""

        End If

        Return cdlgFile.FileName

    End Function


End Class
End Namespace
