' Closes itself after recording which of two buttons was pressed: btnFba sets isFBA and btnJiko
' sets isJikoHassou, each clearing the other, for the caller to read once the form closes. Closing
' the form any other way leaves both False.
Namespace Symeren
Public Class frmFBAKakunin
    Public isFBA As Boolean
    Public isJikoHassou As Boolean

    Private Sub btnFba_Click(sender As Object, e As EventArgs) Handles btnFba.Click
        Try
            isFBA = True
            isJikoHassou = False
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnJiko_Click(sender As Object, e As EventArgs) Handles btnJiko.Click
        Try
            isFBA = False
            isJikoHassou = True
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

End Class
End Namespace
