Imports System.Diagnostics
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
    Private ReadOnly server As Process
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "symeren-mail-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim project As String = Path.Combine(RepoRoot(), "stubs", "SymerenBackend")
        Dim dll As String = Path.Combine(project, "bin", "Debug", "net10.0", "SymerenBackend.dll")
        If Not File.Exists(dll) Then
            Using build As Process = Process.Start(New ProcessStartInfo("dotnet", "build """ & project & """ -v q") With {.UseShellExecute = False})
                build.WaitForExit()
            End Using
        End If
        Dim args As String = """" & dll & """ --data """ & dataDir & """ --urls http://127.0.0.1:" & FreePort() &
            " --smtp-port " & SmtpPort & " --pop3-port " & Pop3Port
        server = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        server.BeginOutputReadLine()
        server.BeginErrorReadLine()
        Dim deadline As Date = Now.AddSeconds(60)
        Do
            Try
                Using c As New TcpClient()
                    c.Connect(IPAddress.Loopback, Pop3Port)
                    Exit Do
                End Using
            Catch ex As SocketException
                If Now > deadline OrElse server.HasExited Then Throw New InvalidOperationException("mail stand-in did not start", ex)
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Friend Shared Function RepoRoot() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "stubs", "SymerenBackend"))
            dir = dir.Parent
        Loop
        If dir Is Nothing Then Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
        Return dir.FullName
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not server.HasExited Then server.Kill()
            server.WaitForExit(5000)
        Catch
        End Try
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub
End Class
