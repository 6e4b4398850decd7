' Fills the about dialog from assembly information and the UtilSymeren name when the form loads,
' closes it on OK, and opens a product web page when the name link is clicked.
Imports System.IO

Namespace Symeren
Public NotInheritable Class AboutBox1

    Private Sub AboutBox1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' タイトルを設定する
        Dim ApplicationTitle As String
        ' When the assembly title is empty, the fallback is the UtilSymeren name without its
        ' extension.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(UtilSymeren.getName)
        End If
        Me.Text = String.Format("{0} のバージョン情報", UtilSymeren.getName)
        ' ダイアログの残りの部分にアセンブリ情報を設定する
        Me.lblProductName.Text = UtilSymeren.getName
        Me.LabelVersion.Text = String.Format("バージョン {0}", My.Application.Info.Version.ToString)
        Me.lblCompanyName.Text = "株式会社サンプル"
        Me.TextBoxDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub lblProductName_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblProductName.LinkClicked
        ' Process.Start opens the address with the system's default handler. A failure is passed
        ' to UtilSymeren.ErrorLog with False as the second argument instead of escaping the click
        ' handler.
        Try
            System.Diagnostics.Process.Start("https://www.product.example/")
        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub
End Class
End Namespace
