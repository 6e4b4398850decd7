Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the mail stand-in (stubs/SymerenBackend: SMTP + POP3 on 127.0.0.1, free ports, a fresh
''' data folder) for the mail tests, and stops that process afterwards.
''' </summary>
Public Class MailServerFixture
    Implements IDisposable

    Public ReadOnly SmtpPort As Integer = FreePort()
    Public ReadOnly Pop3Port As Integer = FreePort()
    Private ReadOnly server As BackendStandIn
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "symeren-mail-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        server = New BackendStandIn(dataDir, New Uri("http://127.0.0.1:" & FreePort() & "/"), SmtpPort, Pop3Port)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Dispose()
        DeleteFolders(dataDir)
    End Sub
End Class
