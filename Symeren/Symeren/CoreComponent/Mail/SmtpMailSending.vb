Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports MimeKit

Namespace Symeren.CoreComponent.Mail
''' <summary>
''' Sends mails over SMTP (MailKit). The connection is opened at the first Send and kept for the
''' following ones until Dispose; it logs on when a user is given.
''' </summary>
Public Class SmtpMailSending
    Implements IDisposable

    Private ReadOnly server As String
    Private ReadOnly port As Integer
    Private ReadOnly user As String
    Private ReadOnly password As String
    Private ReadOnly useSsl As Boolean
    Private client As SmtpClient

    Public Sub New(server As String, port As Integer, user As String, password As String, useSsl As Boolean)
        Me.server = server
        Me.port = port
        Me.user = user
        Me.password = password
        Me.useSsl = useSsl
    End Sub

    Public Sub Send(info As SendMailInfo)
        If client Is Nothing OrElse Not client.IsConnected Then
            client = New SmtpClient()
            client.Connect(server, port, SecureOptions(useSsl, port, 465))
            If Not String.IsNullOrEmpty(user) Then client.Authenticate(user, If(password, ""))
        End If
        Dim message As New MimeMessage()
        message.From.Add(MailboxAddress.Parse(info.FromAddress))
        message.To.AddRange(InternetAddressList.Parse(info.ToAddress))
        If Not String.IsNullOrWhiteSpace(info.CcAddress) Then message.Cc.AddRange(InternetAddressList.Parse(info.CcAddress))
        message.Subject = info.Subject
        message.Body = New TextPart("plain") With {.Text = info.Body}
        client.Send(message)
    End Sub

    ''' <summary>SSL on connect on the implicit-TLS port, STARTTLS on others; none without SSL.</summary>
    Friend Shared Function SecureOptions(useSsl As Boolean, port As Integer, implicitPort As Integer) As SecureSocketOptions
        If Not useSsl Then Return SecureSocketOptions.None
        Return If(port = implicitPort, SecureSocketOptions.SslOnConnect, SecureSocketOptions.StartTls)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        SmtpMailSending.Close(client)
        client = Nothing
    End Sub

    ''' <summary>Logs off (its errors ignored) and frees a POP3 or SMTP connection; nothing when there is none.</summary>
    Friend Shared Sub Close(client As MailKit.MailService)
        If client Is Nothing Then Return
        Try
            If client.IsConnected Then client.Disconnect(True)
        Catch
        End Try
        client.Dispose()
    End Sub
End Class
End Namespace
