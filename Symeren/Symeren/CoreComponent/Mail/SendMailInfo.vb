Namespace Symeren.CoreComponent.Mail
''' <summary>
''' One mail to send: sender, recipients (comma-separated), cc (comma-separated, may be empty),
''' subject and plain-text body.
''' </summary>
Public Class SendMailInfo
    Public ReadOnly FromAddress As String
    Public ReadOnly ToAddress As String
    Public ReadOnly CcAddress As String
    Public ReadOnly Subject As String
    Public ReadOnly Body As String

    Public Sub New(fromAddress As String, toAddress As String, ccAddress As String, subject As String, body As String)
        Me.FromAddress = fromAddress
        Me.ToAddress = toAddress
        Me.CcAddress = ccAddress
        Me.Subject = subject
        Me.Body = body
    End Sub

    Public Overrides Function ToString() As String
        Return "From:" & FromAddress & " To:" & ToAddress & " Cc:" & CcAddress & " Subject:" & Subject
    End Function
End Class
End Namespace
