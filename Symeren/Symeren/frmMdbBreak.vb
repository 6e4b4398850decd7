' Handles the recovery dialog shown when the MDB database is broken. The caller sets
' blZenDataOutput before showing it, and the Shown handler reports from that flag whether product
' data was exported. The user can restore the MDB from the BackUp folder or from a file they pick,
' open the manual, or close. Both restores overwrite the database in the application folder.
' blEndOK records the outcome: True after a restore, after Close, or when no backup exists; False
' when auto restore is declined. An exception during auto restore closes the form without changing
' blEndOK.
Option Strict Off
Option Explicit On
Namespace Symeren
Public Class frmMdbBreak
    ''' <summary>
    ''' Starts False. Set True on the finishing paths and False when the user declines auto restore.
    ''' </summary>
    Public blEndOK As Boolean
    ''' <summary>商品データを出力したかどうかを取得、設定します
    ''' </summary>
    Public blZenDataOutput As Boolean

    Private Sub frmMdbBreak_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        UtilSymeren.ErrorLog("ＭＤＢが壊れた時のユーザー選択画面を開きました。", False)
        ' This flag must be set before the form is shown, because it is read only once, here.
        If blZenDataOutput = True Then
            lblZendataOutput.Text = "デスクトップに、現時点での商品情報を出力しました。" & vbNewLine _
                                  & "操作マニュアルの【Ｑ＆Ａ】のＱ１２を参照してください。"
        Else
            lblZendataOutput.Text = "商品情報を出力出来ませんでした。"
        End If
    End Sub
    Private Sub frmMdbBreak_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        UtilSymeren.ErrorLog("ＭＤＢが壊れた時のユーザー選択画面を閉じました。", False)
    End Sub

    Private Sub btnAutoRestore_Click(sender As Object, e As EventArgs) Handles btnAutoRestore.Click
        Dim Fname As String
        Try
            UtilSymeren.ErrorLog("自動リストアを選択しました。", False)
            Dim Dname As String
            Dname = "\SymerenDataBase.mdb"
            ' Dname carries the leading backslash. Example: an app folder C:\App gives
            ' C:\App\BackUp\SymerenDataBase.mdb, which is copied over
            ' C:\App\SymerenDatabase.mdb.
            Fname = My.Application.Info.DirectoryPath.ToString & "\BackUp" & Dname
            ' Without a backup file nothing is copied, and the user is sent to the manual instead.
            If System.IO.File.Exists(Fname) Then
                Dim CreateTime As Date
                ' The backup's creation time is shown so the user can judge how much recent data
                ' the restore would discard.
                CreateTime = System.IO.File.GetCreationTime(Fname)
                Dim Fmsg As String = "前回バックアップした日時（" & CreateTime.ToString & "） のＭＤＢに戻しますか？" & vbNewLine _
                                   & "前回バックアップした日時からの、出品・受注・価格改定の情報は消えてしまいます。"
                If vbYes = MsgBox(Fmsg, vbYesNo, "確認メッセージ") Then
                    ' The last argument lets Copy overwrite the existing database.
                    System.IO.File.Copy(Fname, My.Application.Info.DirectoryPath.ToString & "\SymerenDatabase.mdb", True)
                    MsgBox("自動リストアしました。せど楽を再起動させて、起動するかご確認ください。" & vbNewLine _
                         & "その後、操作マニュアルの【Ｑ＆Ａ】のＱ１２を参照してください。")
                    UtilSymeren.ErrorLog("自動リストア：自動リストアしました。", False)
                    blEndOK = True
                    Me.Close()
                Else
                    blEndOK = False
                End If
            Else
                '自動でリストアする為に準備されたデータが無かった
                Dim Fmsg As String = "リストアで使うファイル（" & Fname & "）が見つかりません。" & vbNewLine _
                                   & "自動でのリストアは出来ません。" & vbNewLine _
                                   & "操作マニュアルを開きますので、【Ｑ＆Ａ】のＱ１２を参照してください。"
                MsgBox(Fmsg, MsgBoxStyle.Exclamation, "確認メッセージ")
                UtilSymeren.ErrorLog("自動リストア：自動リストアで使うファイル" & vbNewLine _
                                    & "（" & Fname & "）" & vbNewLine _
                                    & "が見つかりませんでした。", False)
                System.Diagnostics.Process.Start("https://www.support.example/Manual/ProManual.pdf")
                ' This path still sets blEndOK True even though nothing was restored.
                blEndOK = True
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
            ' Closes without touching blEndOK, so it keeps whatever value it had.
            Me.Close()
        End Try
    End Sub

    Private Sub btnSelfRestore_Click(sender As Object, e As EventArgs) Handles btnSelfRestore.Click
        Try
            UtilSymeren.ErrorLog("操作マニュアルを選択しました。", False)
            System.Diagnostics.Process.Start("https://www.support.example/Manual/ProManual.pdf")
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        UtilSymeren.ErrorLog("閉じるを選択しました。", False)
        blEndOK = True
        Me.Close()
    End Sub

    Private Sub btnManualRestore_Click(sender As Object, e As EventArgs) Handles btnManualRestore.Click
        Dim selectedDatabase As String
        selectedDatabase = SelectFileWindow()
        ' An empty string is SelectFileWindow's signal that the dialog was cancelled.
        If selectedDatabase = "" Then
            '変更はキャンセルされた
        Else
            ' Blocks choosing the live database in the application folder, which would otherwise
            ' be copied onto itself.
            If selectedDatabase = My.Application.Info.DirectoryPath.ToString & "\SymerenDataBase.mdb" Then
                MsgBox("そのファイルは指定できません")
            Else
                If vbYes = MsgBox("以下の場所のデータベースが選択されました。" & vbNewLine & vbNewLine _
                                & selectedDatabase & vbNewLine & vbNewLine _
                                & "リストアしますか？", vbYesNo, "確認メッセージ") Then
                    Try
                        System.IO.File.Copy(selectedDatabase, My.Application.Info.DirectoryPath.ToString & "\SymerenDatabase.mdb", True)
                        MsgBox("手動リストアしました。せど楽が起動するかご確認ください。")
                        UtilSymeren.ErrorLog("手動リストア：手動リストアしました。", False)
                        blEndOK = True
                        Me.Close()
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                        UtilSymeren.ErrorLog(ex.ToString, False)
                    End Try
                End If

            End If

        End If
    End Sub

    Private Function SelectFileWindow() As String
        'ダイアログボックスを閉じた後、ファイル名を返す
        Dim ofd As New OpenFileDialog()

        '初期表示するディレクトリを指定する
        ofd.InitialDirectory = My.Application.Info.DirectoryPath + "\"
        '[ファイルの種類]に表示される選択肢を指定する
        ofd.Filter = "せど楽データベース (*.mdb)|*.mdb"
        '[ファイルの種類]ではじめに選択されるものを指定する
        ofd.FilterIndex = 0
        'タイトルを設定する
        ofd.Title = "開くファイルを選択してください"
        '[次回のダイアログ表示時に前回のディレクトリを復元する]に指定する
        ofd.RestoreDirectory = True
        'ユーザーが存在しないファイル名を指定した時に警告を表示する
        'デフォルトでTrue
        ofd.CheckFileExists = True
        'ユーザーが存在しないパスを指定した時に警告を表示する
        'デフォルトでTrue
        ofd.CheckPathExists = True

        'ダイアログを表示する
        If ofd.ShowDialog() = DialogResult.OK Then
            'OKボタンがクリックされたとき

            'ファイル名を返す
        Else
            ' Clearing FileName makes any non-OK result return an empty string, which callers
            ' treat as a cancel.
            ofd.FileName = ""
        End If
        Return ofd.FileName
    End Function

End Class
End Namespace
