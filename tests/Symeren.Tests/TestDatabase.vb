Imports Mono.Data.Sqlite

''' <summary>
''' A fresh SymerenDatabase.mdb (the SQLite file the OleDb stand-in opens) made from the schema
''' shipped with the program, with the program's shared connection pointed at it.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "symeren-db-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly FilePath As String = Path.Combine(Folder, "SymerenDatabase.mdb")

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim schema As String = Path.Combine(MailServerFixture.RepoRoot(), "004_Symeren", "src", "Symeren", "DataBase", "SymerenDatabase.sql")
        Using con As New SqliteConnection("Data Source=" & FilePath & ";Version=3")
            con.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(schema), con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Symeren.UtilSymeren.SymerenFolder = Folder
        Symeren.UtilSymeren.myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & FilePath
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
