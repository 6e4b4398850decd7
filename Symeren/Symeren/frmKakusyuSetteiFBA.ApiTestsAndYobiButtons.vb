' Holds the settings form's handlers for Amazon connection tests, scheduling of periodic order
' reports, the confirmation checkboxes, the FBA filter inputs and the spare save/load buttons. The
' test and schedule buttons call GoodsInfo.GetMWSResponseBody, read the returned text, and only
' then set the matching checkbox and Parameters flag. The MWS, SP-API and report checkboxes are
' bound to Click rather than CheckedChanged, so setting them from code, as the buttons do, raises
' no dialogs. Errors are shown in a message box and written through UtilSymeren.ErrorLog.
Imports VBReport.Viewer
Imports System.Text.Json
Imports System.Net.Http
Imports Newtonsoft.Json

Imports ICSharpCode.SharpZipLib
Imports System.Security.Cryptography
Imports ICSharpCode.SharpZipLib.Zip

Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Success is decided by the absence of a Japanese error phrase in the response body, not by a
    ''' status code; any other response text counts as success.
    ''' </summary>
    Private Sub btnMWSTest_Click(sender As Object, e As EventArgs) Handles btnMWSTest.Click
        Try
            Dim s As String = GoodsInfo.GetMWSResponseBody(88, "", False, "", "")
            Dim str As String = ""

            ' Only this branch sets chkMWS and Parameters.isMWS; a failed test leaves both as they
            ' were.
            If s.Contains("エラーを返しました") = False Then
                str = "MWS接続テストに成功しました。"
                MsgBox(str, MsgBoxStyle.Information, "確認メッセージ")
                RaiseEvent Message(str)
                chkMWS.Checked = True
                Parameters.isMWS = True
            Else
                ' The conditions are tested in order and the first substring match picks the
                ' message, so a body holding two known phrases gets the earlier one; unmatched
                ' bodies get the generic message.
                If s.Contains("does not have access to the given marketplace") = True Then
                    str = "MWS接続テストに失敗しました。" & ControlChars.NewLine & "MWSの利用権がありません。"
                ElseIf s.Contains("AuthToken is not valid for SellerId and AWSAccountId") = True Then
                    str = "MWS接続テストに失敗しました。" & ControlChars.NewLine & "MWSの利用権がありません。" & ControlChars.NewLine & "MWS認証トークンが変わったため動作しなくなりました。" & ControlChars.NewLine & "バックアップデータも使えないため" & ControlChars.NewLine & "せど楽の再インストールが必要です。" & ControlChars.NewLine & "※MWS認証トークンの変更はしないでください。"
                ElseIf s.Contains("Access denied") = True Then
                    str = "MWS接続テストに失敗しました。" & ControlChars.NewLine & "MWSの利用権がありません。" & ControlChars.NewLine & "アマゾンアカウントの状態を確認してください。"
                ElseIf s.Contains("ListMatchingProducts is denied") = True Then
                    str = "MWS接続テストに失敗しました。" & ControlChars.NewLine & "MWSの利用権がありません。" & ControlChars.NewLine & "アマゾンアカウントが小口になっていないか確認してください。"
                ElseIf s.Contains("サーバーによって切断されました") = True Or s.Contains("リモート名を解決できませんでした") = True Then
                    str = "MWS接続テストに失敗しました。" & ControlChars.NewLine & "サーバーとの通信に失敗しました。" & ControlChars.NewLine & "セキュリティソフトを止めてみてください。"
                ElseIf s.Contains("The seller does not have an eligible Amazon account to call Amazon MWS") = True Then
                    str = "MWS接続テストに失敗しました。" & ControlChars.NewLine & "MWSの利用権がありません。"
                Else
                    str = "MWS接続テストに失敗しました。"
                End If
                ' The raw response is appended after the chosen message so the box, the event and
                ' the log all carry the server's own text.
                MsgBox(str & ControlChars.NewLine & s, MsgBoxStyle.Information, "確認メッセージ")
                RaiseEvent Message(str & ControlChars.NewLine & s)
                UtilSymeren.ErrorLog(str & ControlChars.NewLine & s, False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the combo box choice into a report schedule and sends it through GetMWSResponseBody;
    ''' the SP-API path and the older path use different value formats and report types.
    ''' </summary>
    Private Sub btnTeikiReport_Click(sender As Object, e As EventArgs) Handles btnTeikiReport.Click
        Try
            Dim TeikiReport As String

            If UtilSymeren.SpApiOAuthFlag = True Then
                Dim RequestReportResponse As String
                ' ISO 8601 durations, for example "３０分" becomes PT30M and "１時間" becomes PT1H; the
                ' items use full-width digits and must match the combo box text exactly.
                Select Case cmbTeikiReport.SelectedItem
                    Case "５分"
                        TeikiReport = "PT5M"
                    Case "１５分"
                        TeikiReport = "PT15M"
                    Case "３０分"
                        TeikiReport = "PT30M"
                    Case "１時間"
                        TeikiReport = "PT1H"
                    Case "２時間"
                        TeikiReport = "PT2H"
                    Case "４時間"
                        TeikiReport = "PT4H"
                    Case "８時間"
                        TeikiReport = "PT8H"
                    Case "１２時間"
                        TeikiReport = "PT12H"
                    Case "停止"
                        TeikiReport = "_NEVER_"
                    Case Else
                        Throw New ApplicationException("存在しない時間です")
                End Select
                '8:GET_ORDER_REPORT_DATA_SHIPPING.
                RequestReportResponse = GoodsInfo.GetMWSResponseBody(8, "", False, TeikiReport, "GET_ORDER_REPORT_DATA_SHIPPING")
                UtilSymeren.ErrorLog("[SP-API] btnTeikiReport_Click responce:[" & RequestReportResponse & "]", True)
            Else
                ' This table has no "５分" entry, so choosing five minutes without the SP-API flag
                ' throws and reaches the failure message.
                Select Case cmbTeikiReport.SelectedItem
                    Case "１５分"
                        TeikiReport = "_15_MINUTES_"
                    Case "３０分"
                        TeikiReport = "_30_MINUTES_"
                    Case "１時間"
                        TeikiReport = "_1_HOUR_"
                    Case "２時間"
                        TeikiReport = "_2_HOURS_"
                    Case "４時間"
                        TeikiReport = "_4_HOURS_"
                    Case "８時間"
                        TeikiReport = "_8_HOURS_"
                    Case "１２時間"
                        TeikiReport = "_12_HOURS_"
                    Case "停止"
                        TeikiReport = "_NEVER_"
                    Case Else
                        Throw New ApplicationException("存在しない時間です")
                End Select
                ' The response is discarded here, so success on this path only means no exception
                ' was thrown.
                GoodsInfo.GetMWSResponseBody(8, "", False, TeikiReport, "_GET_ORDERS_DATA_")
            End If

            ' The warning for 30 minutes or less is checked after either branch; on the non-SP-API
            ' path "５分" never gets this far.
            If cmbTeikiReport.SelectedItem = "５分" OrElse cmbTeikiReport.SelectedItem = "１５分" OrElse cmbTeikiReport.SelectedItem = "３０分" Then
                MsgBox("定期レポートの設定に成功しました。" & ControlChars.NewLine & ControlChars.NewLine &
                    "指定時間が30分以下となっています。" & ControlChars.NewLine &
                    "運用には十分ご注意ください。", MsgBoxStyle.Information, "確認メッセージ")
            Else
                MsgBox("定期レポートの設定に成功しました。", MsgBoxStyle.Information, "確認メッセージ")
            End If

            ' "_NEVER_" is shared by both paths, so "停止" unchecks the box and clears the flag
            ' whichever API is in use.
            If TeikiReport = "_NEVER_" Then
                chkTeikiReport.Checked = False
                Parameters.isTeikiReport = False
            Else
                chkTeikiReport.Checked = True
                Parameters.isTeikiReport = True
            End If
            ' The index, not the text or duration, is stored, so reordering the combo box items
            ' changes what a saved value means.
            Parameters.TeikiReport = cmbTeikiReport.SelectedIndex

        Catch ex As Exception
            ' The checkbox and Parameters fields are assigned only after the call returns, so a
            ' thrown exception leaves them unchanged.
            MsgBox("定期レポートの設定に失敗しました" & ControlChars.NewLine & ex.ToString)
            UtilSymeren.ErrorLog("定期レポートの設定に失敗しました" & ControlChars.NewLine & ex.ToString, True)
        End Try
    End Sub
    ''' <summary>
    ''' By the time Click fires, Checked already holds the new state, so True means the user just
    ''' ticked it; that is undone so only a passing test can tick the box.
    ''' </summary>
    Private Sub chkMWS_CheckedChanged(sender As Object, e As EventArgs) Handles chkMWS.Click
        Try
            If chkMWS.Checked = True Then
                MsgBox("ボタンを押してMWS接続テストを実行してください。", MsgBoxStyle.Information, "確認メッセージ")
                chkMWS.Checked = False
                Return
            End If

            If chkMWS.Checked = False Then
                ' The default button is No, so pressing Enter keeps the box ticked; only the
                ' checkbox is changed here and Parameters.isMWS is left alone.
                Dim msg = MessageBox.Show("チェックを外すと、せど楽が動かなくなります。" & ControlChars.NewLine &
                    "特別な事情がない限り外さないでください。" & ControlChars.NewLine &
                    "チェックを外す場合は「はい」、外さない場合は「いいえ」を押してください。", "確認画面",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                If msg = DialogResult.Yes Then
                Else
                    chkMWS.Checked = True
                End If
            Else
                Return
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same pattern as the MWS checkbox: a user tick is undone, and an untick needs
    ''' confirmation with No as the default.
    ''' </summary>
    Private Sub chkSPAPI_CheckedChanged(sender As Object, e As EventArgs) Handles chkSPAPI.Click
        Try
            If chkSPAPI.Checked = True Then
                MsgBox("ボタンを押してSP-API接続テストを実行してください。", MsgBoxStyle.Information, "確認メッセージ")
                chkSPAPI.Checked = False
                Return
            End If

            If chkSPAPI.Checked = False Then
                Dim msg = MessageBox.Show("チェックを外すと、せど楽が動かなくなります。" & ControlChars.NewLine &
                    "特別な事情がない限り外さないでください。" & ControlChars.NewLine &
                    "チェックを外す場合は「はい」、外さない場合は「いいえ」を押してください。", "確認画面",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                If msg = DialogResult.Yes Then
                Else
                    chkSPAPI.Checked = True
                End If
            Else
                Return
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub
    ''' <summary>
    ''' Also bound to Click: ticking by hand is undone because only the schedule button may set it,
    ''' and unticking asks for confirmation; Parameters.isTeikiReport is not changed here.
    ''' </summary>
    Private Sub chkTeikiReport_Click(sender As Object, e As EventArgs) Handles chkTeikiReport.Click
        Try
            If chkTeikiReport.Checked = True Then
                MsgBox("ボタンを押して定期レポート設定を実行してください。", MsgBoxStyle.Information, "確認メッセージ")
                chkTeikiReport.Checked = False
                Return
            End If

            If chkTeikiReport.Checked = False Then
                Dim msg = MessageBox.Show("チェックを外すと、受注ができなくなります。" & ControlChars.NewLine &
                    "本当に外しますか？" & ControlChars.NewLine &
                    "チェックを外す場合は「はい」、外さない場合は「いいえ」を押してください。", "確認画面",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                If msg = DialogResult.Yes Then
                Else
                    chkTeikiReport.Checked = True
                End If
            Else
                Return
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enabling the box resets the text to 0 and disabling it clears the text, so a disabled field
    ''' never keeps an old number.
    ''' </summary>
    Private Sub chkNotFbaOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotFbaOnly.CheckedChanged
        If chkNotFbaOnly.Checked = True Then
            txtNotFBAOnly.Enabled = True
            txtNotFBAOnly.Text = 0
        Else
            txtNotFBAOnly.Text = ""
            txtNotFBAOnly.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The non-FBA option depends on this box; unticking disables it and then unchecks it, which
    ''' also fires its own handler and clears the text again.
    ''' </summary>
    Private Sub chkFbaOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkFbaOnly.CheckedChanged
        If chkFbaOnly.Checked = True Then
            chkNotFbaOnly.Enabled = True
        Else
            chkNotFbaOnly.Enabled = False
            txtNotFBAOnly.Text = ""
            txtNotFBAOnly.Enabled = False
            chkNotFbaOnly.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Only the numeric keypad decimal key is checked, and it fires on key release, so the whole
    ''' field is cleared, not just the typed point.
    ''' </summary>
    Private Sub txtLimitRate_KeyUp(sender As Object, e As KeyEventArgs) Handles txtLimitRate.KeyUp
        If e.KeyCode = Keys.Decimal Then
            MsgBox("整数のみ入力できます。", , "せど楽")
            txtLimitRate.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' All four save buttons call the same SaveYobiA, so each button stores the same data.
    ''' </summary>
    Private Sub btnSaveYobi1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveYobi1.Click

        'セーブ実行
        Call SaveYobiA()

    End Sub

    ''' <summary>
    ''' All four load buttons call the same LoadYobiA, so whichever is pressed, the same data is
    ''' loaded.
    ''' </summary>
    Private Sub btnLoadYobi1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadYobi1.Click

        'データロード
        Call LoadYobiA()

    End Sub
    Private Sub btnSaveYobi2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveYobi2.Click

        'セーブ実行
        Call SaveYobiA()

    End Sub
    Private Sub btnLoadYobi2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadYobi2.Click

        'データロード
        Call LoadYobiA()

    End Sub

    Private Sub btnSaveYobi3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveYobi3.Click

        'セーブ実行
        Call SaveYobiA()

    End Sub

    Private Sub btnLoadYobi3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadYobi3.Click

        'データロード
        Call LoadYobiA()

    End Sub

    Private Sub btnSaveYobi4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveYobi4.Click

        'セーブ実行
        Call SaveYobiA()

    End Sub
    Private Sub btnLoadYobi4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadYobi4.Click

        'データロード
        Call LoadYobiA()

    End Sub
End Class
End Namespace
