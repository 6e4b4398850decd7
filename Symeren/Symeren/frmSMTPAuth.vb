' Edits the SMTP authentication settings kept in Parameters. Load copies them into the controls,
' OK writes them back with the password passed through UtilSymeren.EncryptString, and Cancel
' closes without saving. The handlers call one another so the dependent controls stay consistent:
' checking POP-before-SMTP unchecks SMTP authentication, the two radio buttons are enabled only
' with authentication, and the account and password boxes only when RdoNext is also checked.
Namespace Symeren
Public Class frmSMTPAuth

    Private Sub ChkSMTPAuth_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSMTPAuth.CheckedChanged
        If ChkSMTPAuth.Checked = True Then
            chkPopBefore.Checked = False
            RdoPOP.Enabled = True
            RdoNext.Enabled = True
            ' The account fields depend on both this box and RdoNext, so their state is recomputed
            ' here.
            RdoNext_CheckedChanged(New Object, New EventArgs)
        Else
            RdoPOP.Enabled = False
            RdoNext.Enabled = False
            RdoNext_CheckedChanged(New Object, New EventArgs)
        End If
    End Sub

    Private Sub chkPopBefore_CheckedChanged(sender As Object, e As EventArgs) Handles chkPopBefore.CheckedChanged
        If chkPopBefore.Checked = True Then
            ChkSMTPAuth.Checked = False
            ' Reruns the authentication handler so the radio buttons and account fields follow the
            ' unchecked box.
            ChkSMTPAuth_CheckedChanged(New Object, New EventArgs)
        Else
            ChkSMTPAuth_CheckedChanged(New Object, New EventArgs)
        End If
    End Sub

    Private Sub RdoNext_CheckedChanged(sender As Object, e As EventArgs) Handles RdoNext.CheckedChanged
        If RdoNext.Checked = True And ChkSMTPAuth.Checked = True Then
            TxtAccount.Enabled = True
            txtPassword.Enabled = True
        Else
            ' Disabling clears the boxes, so OK then saves an empty account and password.
            TxtAccount.Text = ""
            txtPassword.Text = ""

            TxtAccount.Enabled = False
            txtPassword.Enabled = False
        End If
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Try
            Close()
        Catch excep As Exception
            MessageBox.Show(excep.ToString, "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Try

            Parameters.bolBeforePOP = chkPopBefore.Checked
            Parameters.bolA = ChkSMTPAuth.Checked	 	'【1】SMTP認証が必要
            Parameters.bolB = RdoPOP.Checked           'ラヂオボタン（受信メールの設定と同じ）
            Parameters.bolC = RdoNext.Checked         'ラヂオボタン（次の値を使用するを選択)
            Parameters.strB = TxtAccount.Text         '【2】アカウント名
            Parameters.strC = UtilSymeren.EncryptString(txtPassword.Text)          '【3】パスワード(復号化と組み合わせる)

            Close()
        Catch excep As Exception
            MessageBox.Show(excep.ToString, "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub frmSMTPAuth_Load(sender As Object, e As EventArgs) Handles Me.Load
        chkPopBefore.Checked = Parameters.bolBeforePOP
        ChkSMTPAuth.Checked = Parameters.bolA				'【1】SMTP認証が必要
        RdoPOP.Checked = Parameters.bolB           '【2】ラヂオボタン（受信メールの設定と同じ）
        RdoNext.Checked = Parameters.bolC         '【3】ラヂオボタン（次の値を使用するを選択)
        ' Set after the check boxes on purpose: their handlers may clear these boxes, which would
        ' wipe values loaded earlier.
        TxtAccount.Text = Parameters.strB         '【4】アカウント名
        txtPassword.Text = UtilSymeren.DecryptString(Parameters.strC)          '【5】パスワード(復号化と組み合わせる)

    End Sub
End Class
End Namespace
