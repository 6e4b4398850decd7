' Closes the form when its close button is clicked.
Namespace Symeren
Public Class frmUpload

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

End Class
End Namespace
