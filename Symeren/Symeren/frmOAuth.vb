' Watches each page load in the embedded browser and, once a page holds a non-empty value in the
' element with id "token", stores that value in shared state as SpApiRefreshToken, sets
' SpApiOAuthFlag and closes the form.
Namespace Symeren
Public Class frmOAuth

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

        Me.WebBrowser1.ScriptErrorsSuppressed = True

        If Me.WebBrowser1.Document.GetElementById("token") IsNot Nothing Then
            If Me.WebBrowser1.Document.GetElementById("token").GetAttribute("value") <> "" Then
                SpApiRefreshToken = Me.WebBrowser1.Document.GetElementById("token").GetAttribute("value")
                SpApiOAuthFlag = True
                ' The form closes only after the user confirms the message. Pages without the
                ' element, or with an empty value, leave the form open for the next load.
                If MessageBox.Show("RefreshToken取得に成功しました",
                                   "確認メッセージ",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                    Me.Close()
                End If
            End If

        End If

    End Sub
End Class
End Namespace
