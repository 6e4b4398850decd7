Imports System.Configuration
Imports System.Diagnostics
Imports System.Net

''' <summary>
''' Starts the backend stand-in (stubs/SymerenBackend) at the address the program's VendorServer setting names
''' (this project's App.config), on a fresh data folder whose catalog holds the items the tests list; stops that
''' process afterwards. The program's working folder (SymerenFolder, current directory) is a fresh folder too.
''' </summary>
Public Class BackendFixture
    Implements IDisposable

    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "symeren-backend-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "symeren-work-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly server As Process
    Private ReadOnly oldDir As String = Environment.CurrentDirectory

    Public Sub New()
        Dim baseUrl As New Uri(ConfigurationManager.AppSettings("VendorServer"))
        Directory.CreateDirectory(Path.Combine(DataDir, "market"))
        File.WriteAllText(Path.Combine(DataDir, "market", "catalog.json"),
            "[{""Asin"":""4101010013"",""Title"":""こころ (新潮文庫)"",""Ean"":""9784101010014"",""Isbn"":""4101010013"",""SalesRank"":1200," &
            """Offers"":[{""SellerId"":""A2OTHER"",""Condition"":""Used"",""SubCondition"":""Good"",""Price"":300,""Shipping"":350}]}," &
            "{""Asin"":""B00TESTJAN"",""Title"":""テスト用品"",""Ean"":""4901234567894"",""ProductGroup"":""Home""}]", New UTF8Encoding(False))
        Directory.CreateDirectory(WorkDir)
        Environment.CurrentDirectory = WorkDir

        Dim project As String = Path.Combine(RepoRoot(), "stubs", "SymerenBackend")
        Dim dll As String = Path.Combine(project, "bin", "Debug", "net10.0", "SymerenBackend.dll")
        If Not File.Exists(dll) Then
            Using build As Process = Process.Start(New ProcessStartInfo("dotnet", "build """ & project & """ -v q") With {.UseShellExecute = False})
                build.WaitForExit()
            End Using
        End If
        Dim args As String = """" & dll & """ --data """ & DataDir & """ --urls http://127.0.0.1:" & baseUrl.Port & " --smtp-port 0 --pop3-port 0"
        server = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        server.BeginOutputReadLine()
        server.BeginErrorReadLine()
        Dim deadline As Date = Now.AddSeconds(60)
        Do
            Try
                Using wc As New WebClient()
                    wc.DownloadString(baseUrl)
                    Exit Do
                End Using
            Catch ex As WebException
                If Now > deadline OrElse server.HasExited Then Throw New InvalidOperationException("backend stand-in did not start", ex)
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    Private Shared Function RepoRoot() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "stubs", "SymerenBackend"))
            dir = dir.Parent
        Loop
        If dir Is Nothing Then Throw New DirectoryNotFoundException("stubs/SymerenBackend not found above " & AppDomain.CurrentDomain.BaseDirectory)
        Return dir.FullName
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
        Try
            If Not server.HasExited Then server.Kill()
            server.WaitForExit(5000)
        Catch
        End Try
        For Each d In {DataDir, WorkDir}
            Try
                Directory.Delete(d, True)
            Catch
            End Try
        Next
    End Sub
End Class

''' <summary>One stand-in for all backend tests; they run one after another, since the program's settings are shared.</summary>
<CollectionDefinition("backend")>
Public Class BackendCollection
    Implements ICollectionFixture(Of BackendFixture)
End Class
