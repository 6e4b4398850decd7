Imports System.Configuration
Imports System.Diagnostics
Imports System.Net
Imports System.Runtime.Serialization
Imports Mono.Data.Sqlite
Imports Symeren

''' <summary>
''' The program as it stands behind its licence check (frmMain.init): its folder holding
''' SymerenDatabase.mdb made from the shipped schema and the report template, the connection, the
''' settings (Parameters.Init, dbEnvironment), a seller on the MWS route, and the backend stand-in
''' (stubs/SymerenBackend) at the VendorServer address of App.config, on a fresh data folder.
''' MainForm is the frmMain that the order window is opened with; its constructor, which runs the
''' licence check, is not run, only its running-job tables are made.
''' </summary>
Public Class JutyuFixture
    Implements IDisposable

    Public Const SellerId As String = "A1JUTYUTEST"
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "symeren-jutyu-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "symeren-jutyu-backend-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly MainForm As frmMain
    Private ReadOnly server As Process
    Private ReadOnly oldDir As String = Environment.CurrentDirectory

    Public Sub New()
        Dim root As String = RepoRoot()
        Directory.CreateDirectory(WorkDir)
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(WorkDir, "SymerenDatabase.mdb") & ";Version=3")
            cn.Open()
            Using cmd As SqliteCommand = cn.CreateCommand()
                cmd.CommandText = File.ReadAllText(Path.Combine(root, "004_Symeren", "src", "Symeren", "DataBase", "SymerenDatabase.sql"))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        File.Copy(Path.Combine(root, "004_Symeren", "src", "Symeren", "SymerenReport.xls"), Path.Combine(WorkDir, "SymerenReport.xls"))
        Environment.CurrentDirectory = WorkDir

        UtilSymeren.SymerenFolder = WorkDir
        UtilSymeren.myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & WorkDir & "\SymerenDatabase.mdb"
        Parameters.Init()
        DataBase.dbEnvironment.Update()
        UtilSymeren.SellerID = SellerId
        UtilSymeren.MWSAuthToken = "amzn.mws.test-token"
        UtilSymeren.SpApiOAuthFlag = False
        UtilSymeren.SpApiRefreshToken = ""

        Dim baseUrl As New Uri(ConfigurationManager.AppSettings("VendorServer"))
        Directory.CreateDirectory(Path.Combine(DataDir, "market", SellerId))
        Dim project As String = Path.Combine(root, "stubs", "SymerenBackend")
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

        MainForm = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
        GC.SuppressFinalize(MainForm)
        MainForm.processingDic = New Concurrent.ConcurrentDictionary(Of String, Integer)
        MainForm.lastExecTimeDic = New Concurrent.ConcurrentDictionary(Of String, Date)
    End Sub

    ''' <summary>The seller's marketplace file (orders.json, schedules.json) of the backend stand-in.</summary>
    Public Function MarketFile(name As String) As String
        Return Path.Combine(DataDir, "market", SellerId, name)
    End Function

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
        UtilSymeren.myConnection.Close()
        For Each d In {DataDir, WorkDir}
            Try
                Directory.Delete(d, True)
            Catch
            End Try
        Next
    End Sub
End Class

<CollectionDefinition("jutyu")>
Public Class JutyuCollection
    Implements ICollectionFixture(Of JutyuFixture)
End Class
