Imports System.Reflection
Imports System.Runtime.Serialization
Imports Symeren

''' <summary>
''' The main window's own handlers behind the licence check: ツール→リストア and 更新 (the news box). The window is
''' made with its designer's controls (InitializeComponent) but without its constructor, which runs the check.
''' </summary>
<Collection("jutyu")>
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture
    Private ReadOnly main As frmMain

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
        main = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
        GC.SuppressFinalize(main)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(main, Nothing)
        GetType(frmMain).GetMethod("InitializeComponent", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        main.Dispose()
    End Sub

    Private Function Member(Of T)(name As String) As T
        Return CType(GetType(frmMain).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), T)
    End Function

    <Fact>
    Public Sub RestoreReplacesTheLiveDatabase()
        ' A backup in BackUp\ (the folder the dialog starts in) holding a row that the live database lacks.
        UtilSymeren.WriteDB("INSERT INTO exemanage (ExecID, ExecTime) VALUES (99,'backup')")
        Directory.CreateDirectory(Path.Combine(fx.WorkDir, "BackUp"))
        File.Copy(Path.Combine(fx.WorkDir, "SymerenDatabase.mdb"), Path.Combine(fx.WorkDir, "BackUp", "SymerenDataBase.mdb"), True)
        UtilSymeren.WriteDB("DELETE FROM exemanage WHERE ExecID = 99")

        ' The folder dialog and both message boxes are answered with OK, as the user does.
        Using answer As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler answer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot main).ToList()
                        f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                    Next
                End Sub
            answer.Start()
            Member(Of ToolStripMenuItem)("リストアToolStripMenuItem").PerformClick()
        End Using

        Assert.Equal({"SymerenDatabase.mdb"}, Directory.GetFiles(fx.WorkDir, "*.mdb").Select(Function(f) Path.GetFileName(f)).ToArray())
        Assert.Equal(1, UtilSymeren.ReadDB("SELECT * FROM exemanage WHERE ExecID = 99", "exemanage").Tables(0).Rows.Count)
        UtilSymeren.WriteDB("DELETE FROM exemanage WHERE ExecID = 99")
    End Sub

    <Fact>
    Public Sub UpdateShowsTheNewsItems()
        ' A three-item feed at the web-server stand-in's info.example/feed/.
        Dim feed As String = Path.Combine(fx.DataDir, "web", "info.example", "feed", "index.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(feed))
        File.WriteAllText(feed, "<?xml version=""1.0"" encoding=""UTF-8""?><rss version=""2.0""><channel><title>せど楽通信</title><link>http://news.example/</link>" &
            "<item><title>一つ目のお知らせ 2026/1/5</title><link>http://news.example/1</link><pubDate>Mon, 05 Jan 2026 12:00:00 +0900</pubDate></item>" &
            "<item><title>重要なお知らせ 2026/1/6</title><link>http://news.example/2</link><pubDate>Tue, 06 Jan 2026 12:00:00 +0900</pubDate></item>" &
            "<item><title>三つ目のお知らせ 2026/1/7</title><link>http://news.example/3</link><pubDate>Wed, 07 Jan 2026 12:00:00 +0900</pubDate></item>" &
            "</channel></rss>", New UTF8Encoding(False))

        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Member(Of Button)("btnUpdate"), {EventArgs.Empty})

        Dim shown As String = Member(Of RichTextBox)("txtSymerenTusin").Text
        Assert.StartsWith("せど楽通信 新着情報", shown)
        For Each item As String In {"一つ目のお知らせ", "重要なお知らせ", "三つ目のお知らせ", "http://news.example/3"}
            Assert.Contains(item, shown)
        Next
    End Sub
End Class
