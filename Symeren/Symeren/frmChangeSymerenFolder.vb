' Lets the user choose a new folder holding SymerenDatabase.mdb and switch the application to it.
' Browsing only changes the label, and Cancel restores it from the current setting. Change checks
' that the database connection is not open and that the file exists. It then stores the path in
' Parameters and UtilSymeren and points the UtilSymeren connection at the chosen folder.
Imports System.IO.File

Namespace Symeren
Public Class frmChangeSymerenFolder

    Private Sub frmChangeSymerenFolder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblFolderPath.Text = UtilSymeren.SymerenFolder
    End Sub

    ''' <summary>
    ''' Only the displayed path changes here; nothing is applied until btnChange is clicked.
    ''' </summary>
    Private Sub btnChangeFolder_Click(sender As Object, e As System.EventArgs) Handles btnChangeFolder.Click

        Dim myFBD As FolderBrowserDialog
        Dim strPath As String
        myFBD = New FolderBrowserDialog
        Try
            If myFBD.ShowDialog = Windows.Forms.DialogResult.OK Then
                strPath = myFBD.SelectedPath
                lblFolderPath.Text = strPath
            End If
        Catch myError As Exception
            MsgBox(myError.ToString)
            Call ErrorLog(myError.ToString, False)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnChange_Click(sender As Object, e As System.EventArgs) Handles btnChange.Click
        Try
            ' Refuses to switch while the connection is open and closes the form without changing
            ' anything.
            If myConnection.State = Data.ConnectionState.Open Then
                MessageBox.Show("現在データベースを使用中ですので、時間を置いてから変更してください。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Close()
                Exit Sub
            End If
            ' The chosen folder must already hold SymerenDatabase.mdb, or nothing is changed.
            If Not Exists(lblFolderPath.Text & "\" & "SymerenDatabase.mdb") Then
                MsgBox("SymerenDatabase.mdb ファイルが存在するフォルダを「せど楽フォルダ」として指定してください")
                Exit Sub
            End If
            ' Before Parameters.Init runs, myConnection is pointed at the database in the
            ' application's own directory; only after the new folder is stored is
            ' UtilSymeren.myConnection pointed at the chosen folder.
            myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & My.Application.Info.DirectoryPath.ToString & "\" & "SymerenDatabase.mdb"
            Parameters.Init()
            Parameters.NetWorkFolder = lblFolderPath.Text
            UtilSymeren.SymerenFolder = lblFolderPath.Text
            UtilSymeren.myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & UtilSymeren.SymerenFolder & "\" & "SymerenDatabase.mdb"

            MsgBox("保存しました。", , "確認メッセージ")
        Catch myError As Exception
            MsgBox(myError.ToString)
            Call ErrorLog(myError.ToString, False)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        ' Discards an unapplied browse choice by showing the current folder again.
        lblFolderPath.Text = UtilSymeren.SymerenFolder
    End Sub
End Class
End Namespace
