' Clicking Search copies the entered text to frmJutyu.SearchStr, then closes this dialog.
Namespace Symeren
Public Class frmJutyuSearch
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        frmJutyu.SearchStr = txtSearchStr.Text
        Close()
    End Sub
End Class
End Namespace
