Imports System.Configuration
Imports System.Diagnostics
Imports System.Reflection
Imports System.Runtime.Serialization
Imports Symeren

' This test and the order-window tests each start the backend stand-in on App.config's port: one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' 終了 (frmMain.btnQuit and the main window's closing) ends the program with End, so it runs in a
''' process of its own: this test runs itself again under the same xunit runner, which then takes
''' the other branch (QuitFolder set) and clicks 終了 in a main window made as the program makes it
''' behind its licence check.
''' </summary>
Public Class QuitTests

    Private Const QuitFolder As String = "SYMEREN_QUIT_FOLDER"

    <Fact>
    Public Sub QuitEndsTheProgramAfterItsBackupAndItsLogReachesTheWebServer()
        If Environment.GetEnvironmentVariable(QuitFolder) IsNot Nothing Then
            ClickQuit(Environment.GetEnvironmentVariable(QuitFolder))
            Throw New Exception("終了 came back instead of ending the program")
        End If
        Dim folder As String = Path.Combine(Path.GetTempPath(), "symeren-quit-" & Guid.NewGuid().ToString("N"))
        Dim dataDir As String = folder & "-backend"
        Try
            Using server As New BackendStandIn(dataDir, New Uri(ConfigurationManager.AppSettings("VendorServer")))
                Dim start As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName,
                    """" & Environment.GetCommandLineArgs()(0) & """ """ & GetType(QuitTests).Assembly.Location & """ -noshadow -method " &
                    GetType(QuitTests).FullName & "." & NameOf(QuitEndsTheProgramAfterItsBackupAndItsLogReachesTheWebServer)) With {
                    .UseShellExecute = False, .RedirectStandardOutput = True}
                start.EnvironmentVariables(QuitFolder) = folder
                Using program As Process = Process.Start(start)
                    Dim output As Threading.Tasks.Task(Of String) = program.StandardOutput.ReadToEndAsync()
                    If Not program.WaitForExit(120000) Then program.Kill()
                    Assert.True(program.HasExited AndAlso program.ExitCode = 0, "終了 did not end the program: " & output.Result)
                End Using
            End Using
            Assert.NotEmpty(Directory.GetFiles(Path.Combine(folder, "BackUp"), "*.mdb"))
            Assert.Contains("mesmes=せど楽、終了しました。", File.ReadAllText(Path.Combine(dataDir, "web", "www.seller-tools.example", "mk2log.log")))
        Finally
            DeleteFolders(folder, dataDir)
        End Try
    End Sub

    ''' <summary>
    ''' The program's folder with its database holding one item (so 終了 backs it up), and frmMain as its
    ''' constructor and Load leave it after the licence check (init): its controls, its errorlist, its
    ''' FormClosing handler and its ten-minute timer; shown, then 終了 clicked.
    ''' </summary>
    Private Shared Sub ClickQuit(folder As String)
        ShippedSchema.CreateDatabase(folder)
        Environment.CurrentDirectory = folder
        Parameters.Init()
        UtilSymeren.WriteDB("INSERT INTO goods (SKU) VALUES ('QUIT-1')")
        Dim main As frmMain = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(main, Nothing)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(frmMain).GetMethod("InitializeComponent", flags).Invoke(main, Nothing)
        GetType(frmMain).GetField("errorlist", flags).SetValue(main, New List(Of String))
        AddHandler main.FormClosing, CType([Delegate].CreateDelegate(GetType(FormClosingEventHandler), main, "frmMain_FormClosing"), FormClosingEventHandler)
        main.TenMinuteTimer = New Timers.Timer()
        main.Show()
        Application.DoEvents()
        GetType(Control).GetMethod("OnClick", flags).Invoke(CType(main.Controls.Find("btnQuit", True).Single(), Control), {EventArgs.Empty})
    End Sub
End Class
