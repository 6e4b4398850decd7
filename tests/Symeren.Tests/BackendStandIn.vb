Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The backend stand-in (stubs/SymerenBackend) as the test projects run it: built first when its dll is missing,
''' started on a data folder with HTTP on the port of baseUrl and SMTP/POP3 on the ports given (0: off), waited for
''' until it answers (POP3 when on, else HTTP at baseUrl; at most 60 s), and stopped on Dispose.
''' Shared by the VB test projects (linked into them).
''' </summary>
Public Class BackendStandIn
    Implements IDisposable

    Private ReadOnly server As Process

    Public Sub New(dataDir As String, baseUrl As Uri, Optional smtpPort As Integer = 0, Optional pop3Port As Integer = 0)
        Dim project As String = Path.Combine(TestFolders.RepoRoot(), "stubs", "SymerenBackend")
        Dim dll As String = Path.Combine(project, "bin", "Debug", "net10.0", "SymerenBackend.dll")
        If Not File.Exists(dll) Then
            Using build As Process = Process.Start(New ProcessStartInfo("dotnet", "build """ & project & """ -v q") With {.UseShellExecute = False})
                build.WaitForExit()
            End Using
        End If
        Dim args As String = """" & dll & """ --data """ & dataDir & """ --urls http://127.0.0.1:" & baseUrl.Port &
            " --smtp-port " & smtpPort & " --pop3-port " & pop3Port
        server = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        server.BeginOutputReadLine()
        server.BeginErrorReadLine()
        Dim deadline As Date = Now.AddSeconds(60)
        Do
            Try
                If pop3Port <> 0 Then
                    Using c As New TcpClient()
                        c.Connect(IPAddress.Loopback, pop3Port)
                    End Using
                Else
                    Using wc As New WebClient()
                        wc.DownloadString(baseUrl)
                    End Using
                End If
                Exit Do
            Catch ex As Exception When TypeOf ex Is WebException OrElse TypeOf ex Is SocketException
                If Now > deadline OrElse server.HasExited Then
                    Dispose()
                    Throw New InvalidOperationException("backend stand-in did not start", ex)
                End If
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not server.HasExited Then server.Kill()
            server.WaitForExit(5000)
        Catch
        End Try
    End Sub
End Class
