Namespace Symeren
''' <summary>
''' The non-modal error box of frmSyuppin: shows the message until closed. Closing it clears the
''' owner's FrmError, which ends the owner's wait loop.
''' </summary>
Public Class frmError
    Inherits System.Windows.Forms.Form

    Private ReadOnly ownerForm As frmSyuppin
    Private WithEvents btnOK As New Button()
    Private lblMessage As New Label()

    Public Sub New(owner As frmSyuppin, message As String, title As String)
        ownerForm = owner
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        TopMost = True
        ClientSize = New Size(420, 160)
        lblMessage.Text = message
        lblMessage.SetBounds(12, 12, 396, 100)
        btnOK.Text = "OK"
        btnOK.SetBounds(320, 122, 88, 28)
        Controls.Add(lblMessage)
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub frmError_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If ownerForm IsNot Nothing Then ownerForm.FrmError = Nothing
    End Sub
End Class
End Namespace
