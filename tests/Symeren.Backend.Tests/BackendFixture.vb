Imports System.Configuration

''' <summary>
''' Starts the backend stand-in (stubs/SymerenBackend) at the address the program's VendorServer setting names
''' (this project's App.config), on a fresh data folder whose catalog holds the items the tests list; stops that
''' process afterwards. The program's working folder (SymerenFolder, current directory) is a fresh folder too.
''' </summary>
Public Class BackendFixture
    Implements IDisposable

    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "symeren-backend-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "symeren-work-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly server As BackendStandIn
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

        server = New BackendStandIn(DataDir, baseUrl)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
        server.Dispose()
        DeleteFolders(DataDir, WorkDir)
    End Sub
End Class

''' <summary>One stand-in for all backend tests; they run one after another, since the program's settings are shared.</summary>
<CollectionDefinition("backend")>
Public Class BackendCollection
    Implements ICollectionFixture(Of BackendFixture)
End Class
