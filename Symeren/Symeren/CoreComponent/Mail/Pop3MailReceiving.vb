Imports MailKit.Net.Pop3
Imports MimeKit

Namespace Symeren.CoreComponent.Mail
''' <summary>
''' Reads mails over POP3 (MailKit). Creating it connects and logs on (also the POP-before-SMTP
''' logon); Dispose logs off.
''' </summary>
Public Class Pop3MailReceiving
    Implements IDisposable

    Private client As Pop3Client

    Public Sub New(server As String, port As Integer, account As String, password As String, useSsl As Boolean)
        client = New Pop3Client()
        client.Connect(server, port, SmtpMailSending.SecureOptions(useSsl, port, 995))
        client.Authenticate(account, If(password, ""))
    End Sub

    ''' <summary>
    ''' The mails received at or after fromDate, oldest first, without the one whose ID is
    ''' lastMessageID (the last one already read).
    ''' </summary>
    Public Function ReceiveMails(fromDate As DateTime, lastMessageID As String) As List(Of ReciveMailModel)
        Dim mails As New List(Of ReciveMailModel)
        For i As Integer = 0 To client.Count - 1
            Dim message As MimeMessage = client.GetMessage(i)
            Dim received As DateTime = If(message.Date = DateTimeOffset.MinValue, DateTime.MinValue, message.Date.LocalDateTime)
            If received < fromDate Then Continue For
            If Not String.IsNullOrEmpty(lastMessageID) AndAlso message.MessageId = lastMessageID Then Continue For
            mails.Add(New ReciveMailModel With {
                .MessageID = message.MessageId,
                .ReceiveDate = received,
                .FromAddress = message.From.Mailboxes.Select(Function(m) m.Address).FirstOrDefault(),
                .ToAddress = message.To.Mailboxes.Select(Function(m) m.Address).ToList(),
                .Subject = message.Subject,
                .Body = CrLf(If(message.TextBody, message.HtmlBody))})
        Next
        Return mails.OrderBy(Function(m) m.ReceiveDate).ToList()
    End Function

    ''' <summary>Line ends as mail carries them (CR LF), which the callers split on.</summary>
    Private Shared Function CrLf(text As String) As String
        If text Is Nothing Then Return Nothing
        Return System.Text.RegularExpressions.Regex.Replace(text, "\r?\n", vbCrLf)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        SmtpMailSending.Close(client)
        client = Nothing
    End Sub
End Class
End Namespace
