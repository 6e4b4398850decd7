Imports Mono.Data.Sqlite

''' <summary>
''' The program's database as the tests make it: a fresh SymerenDatabase.mdb (the SQLite file the OleDb stand-in
''' opens) from the schema shipped with the program (Symeren/DataBase/SymerenDatabase.sql), with the program's
''' folder and shared connection pointed at it as frmMain's start-up does. Shared by the VB test projects (linked into them).
''' </summary>
Public Module ShippedSchema

    ''' <summary>Makes the folder and SymerenDatabase.mdb in it, and points UtilSymeren at it.</summary>
    Public Sub CreateDatabase(folder As String)
        Directory.CreateDirectory(folder)
        Using con As New SqliteConnection("Data Source=" & Path.Combine(folder, "SymerenDatabase.mdb") & ";Version=3")
            con.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(TestFolders.RepoRoot(), "Symeren", "Symeren", "DataBase", "SymerenDatabase.sql")), con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Symeren.UtilSymeren.SymerenFolder = folder
        Symeren.UtilSymeren.myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & folder & "\SymerenDatabase.mdb"
    End Sub
End Module
