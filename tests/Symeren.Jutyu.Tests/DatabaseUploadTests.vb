Imports System.Configuration
Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Reflection
Imports ICSharpCode.SharpZipLib.Zip
Imports Symeren

''' <summary>
''' ツール→せど楽サーバーにデータベースアップロード (frmMain.DB_UP(0)) answered はい: the zip goes to the FTP stand-in
''' (Debian's pyftpdlib at the VendorFtpServer address of App.config, with the user and password the code sends,
''' writing into the backend stand-in's data folder), the notice to mail_send.php, and the program then removes
''' its zip and folder.
''' </summary>
<Collection("jutyu")>
Public Class DatabaseUploadTests

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
    End Sub

    <Fact>
    Public Sub YesUploadsTheDatabaseZipAndSendsTheNotice()
        Dim ftpRoot As String = Path.Combine(fx.DataDir, "ftp")
        Dim folder As String = Path.Combine(ftpRoot, "ftp.tool-portal.example", "www", "symeren", "user_database")
        Directory.CreateDirectory(folder)
        Dim port As Integer = New Uri(ConfigurationManager.AppSettings("VendorFtpServer")).Port
        ' As after the program's start: its folder (SymerenFolder) is the executable's and holds the database,
        ' and the main window has the message list and the log browser that RecieveMessage writes to.
        Dim exeDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        File.Copy(Path.Combine(fx.WorkDir, "SymerenDatabase.mdb"), Path.Combine(exeDir, "SymerenDatabase.mdb"), True)
        UtilSymeren.SymerenFolder = exeDir
        Dim messages As New ListBox()
        GetType(frmMain).GetProperty("lstMessage", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(fx.MainForm, messages)
        Dim browser As PropertyInfo = GetType(frmMain).GetProperty("LogBrowser", BindingFlags.Instance Or BindingFlags.NonPublic)
        browser.SetValue(fx.MainForm, Activator.CreateInstance(browser.PropertyType))
        ' Under Mono, System.Web's HttpUtility (which DB_UP calls) puts a web configuration in place of this test
        ' domain's App.config; it is put back for the other tests.
        Dim configSystem As FieldInfo = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim appConfig As Object = configSystem.GetValue(Nothing)
        Dim shown As New List(Of String)
        Dim ftp As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & port &
            " -w -u YOUR_FTP_USER -P YOUR_FTP_PASSWORD -d """ & ftpRoot & """") With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            ftp.BeginErrorReadLine()
            Dim deadline As Date = Now.AddSeconds(20)
            Do
                Try
                    Using c As New TcpClient("127.0.0.1", port)
                    End Using
                    Exit Do
                Catch ex As SocketException When Now < deadline
                    Threading.Thread.Sleep(200)
                End Try
            Loop
            ' はい (the first button) on the question; the boxes after it are kept and closed.
            Using answer As New Windows.Forms.Timer With {.Interval = 200}
                AddHandler answer.Tick,
                    Sub()
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                            shown.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                                Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
                            If shown.Count = 1 Then f.Controls.OfType(Of Button)().First().PerformClick() Else f.Close()
                        Next
                    End Sub
                answer.Start()
                GetType(frmMain).GetMethod("せど楽サーバーにデータベースアップロードToolStripMenuItem_Click", BindingFlags.Instance Or BindingFlags.NonPublic).
                    Invoke(fx.MainForm, {Nothing, EventArgs.Empty})
            End Using
        Finally
            ftp.Kill()
            ftp.Dispose()
            UtilSymeren.SymerenFolder = fx.WorkDir
            configSystem.SetValue(Nothing, appConfig)
            File.Delete(Path.Combine(exeDir, "SymerenDatabase.mdb"))
        End Try

        ' The zip arrived whole: it holds the database as it is.
        Dim zip As String = Directory.GetFiles(folder).Single()
        Using z As New ZipFile(zip), m As New MemoryStream()
            z.GetInputStream(z.GetEntry("SymerenDataBase.mdb")).CopyTo(m)
            Assert.Equal(File.ReadAllBytes(Path.Combine(fx.WorkDir, "SymerenDatabase.mdb")), m.ToArray())
        End Using
        ' The notice reached mail_send.php with the file's name, and the program said it was done.
        Dim mail As String = File.ReadAllText(Directory.GetFiles(Path.Combine(fx.DataDir, "mail", "support1@tool-home.example")).Single())
        Assert.Contains(Path.GetFileName(zip), Encoding.UTF8.GetString(Convert.FromBase64String(mail.Substring(mail.IndexOf(vbCrLf & vbCrLf)))))
        Assert.Contains("データベースのアップロードが完了しました。", shown.Last())
        Assert.EndsWith("データベースを「せど楽」サーバーにアップロード 完了", CStr(messages.Items(0)))
        ' The program's own clean-up: no zip and no folder left.
        Assert.False(File.Exists(Path.Combine(exeDir, Path.GetFileName(zip))))
        Assert.False(Directory.Exists(Path.Combine(exeDir, Path.GetFileNameWithoutExtension(zip))))
    End Sub
End Class
