Imports Symeren
Imports Symeren.DataBase

' Order mails go out through UtilSymeren.SendMail (SmtpMailSending on the shop's SMTP settings); the
' 疾風 import reads the checker's mails back with UtilSymeren.getMail over POP3.
<Collection("database")>
Public Class MailTests
    Implements IClassFixture(Of MailServerFixture)

    Private ReadOnly mail As MailServerFixture

    Public Sub New(fixture As MailServerFixture)
        mail = fixture
    End Sub

    ' In a method of its own, so that dbEnvironment loads (from the test database) only when it is called.
    Private Shared Sub SetShopMailServer()
        dbEnvironment.Environment.SMTPServer = "127.0.0.1"
        dbEnvironment.Environment.MailAddress = "shop@example.jp"
    End Sub

    <Fact>
    Public Sub MailSentBySendMailIsReadBackByGetMail()
        Using db As New TestDatabase()
            Parameters.Init()
            SetShopMailServer()
            Parameters.intB = mail.SmtpPort
            Parameters.SmtpUseSsl = False
            Parameters.bolBeforePOP = False
            Parameters.bolA = False
            Parameters.QuatetiaPopServer = "127.0.0.1"
            Parameters.QuatetiaPopPort = mail.Pop3Port
            Parameters.QuatetiaMailAddress = "checker@example.jp"
            Parameters.QuatetiaMailPassword = "secret"
            Parameters.QuatetiaPopUseSsl = False

            UtilSymeren.SendMail("せど楽チェッカー　検索結果 1", "ASIN:4001234567" & vbCrLf & "コメント", "checker@example.jp")
            Threading.Thread.Sleep(1100)
            UtilSymeren.SendMail("せど楽チェッカー　検索結果 2", "ASIN:4007654321", "checker@example.jp")

            ' StPoint 1 reads everything from three days back, oldest first.
            Dim rows As List(Of String()) = UtilSymeren.getMail(1)
            Assert.Equal(2, rows.Count)
            Dim first As String() = rows(0)
            Assert.Equal(7, first.Length)
            Assert.Equal("せど楽チェッカー　検索結果 1", first(3))
            Assert.Equal("ASIN:4001234567" & vbCrLf & "コメント", first(4))
            Assert.Equal("shop@example.jp", first(2))
            Assert.Equal("checker@example.jp", first(6))
            Assert.False(String.IsNullOrEmpty(first(1)))

            ' StPoint 0 goes on after the last mail read, whose ID and date the import keeps in Parameters.
            Parameters.QuatetiaReceivedDate = CDate(first(0))
            Parameters.QuatetiaMessageID = first(1)
            Dim rest As List(Of String()) = UtilSymeren.getMail(0)
            Assert.Equal({"せど楽チェッカー　検索結果 2"}, rest.Select(Function(r) r(3)).ToArray())
        End Using
    End Sub
End Class
