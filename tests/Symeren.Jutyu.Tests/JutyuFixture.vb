Imports System.Configuration
Imports System.Runtime.Serialization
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
    Private ReadOnly server As BackendStandIn
    Private ReadOnly oldDir As String = Environment.CurrentDirectory

    Public Sub New()
        ShippedSchema.CreateDatabase(WorkDir)
        File.Copy(Path.Combine(TestFolders.RepoRoot(), "004_Symeren", "src", "Symeren", "SymerenReport.xls"), Path.Combine(WorkDir, "SymerenReport.xls"))
        Environment.CurrentDirectory = WorkDir

        Parameters.Init()
        DataBase.dbEnvironment.Update()
        UtilSymeren.SellerID = SellerId
        UtilSymeren.MWSAuthToken = "amzn.mws.test-token"
        UtilSymeren.SpApiOAuthFlag = False
        UtilSymeren.SpApiRefreshToken = ""

        Dim baseUrl As New Uri(ConfigurationManager.AppSettings("VendorServer"))
        Directory.CreateDirectory(Path.Combine(DataDir, "market", SellerId))
        server = New BackendStandIn(DataDir, baseUrl)

        MainForm = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
        GC.SuppressFinalize(MainForm)
        MainForm.processingDic = New Concurrent.ConcurrentDictionary(Of String, Integer)
        MainForm.lastExecTimeDic = New Concurrent.ConcurrentDictionary(Of String, Date)
    End Sub

    ''' <summary>The seller's marketplace file (orders.json, schedules.json) of the backend stand-in.</summary>
    Public Function MarketFile(name As String) As String
        Return Path.Combine(DataDir, "market", SellerId, name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
        server.Dispose()
        UtilSymeren.myConnection.Close()
        DeleteFolders(DataDir, WorkDir)
    End Sub
End Class

<CollectionDefinition("jutyu")>
Public Class JutyuCollection
    Implements ICollectionFixture(Of JutyuFixture)
End Class
