Imports System.Globalization
Imports System.Threading
Imports Mono.Data.Sqlite

' The tests share the program's one connection (UtilSymeren.myConnection) and its shared settings,
' so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh SymerenDatabase.mdb made from the schema shipped with the program
''' (Symeren/DataBase/SymerenDatabase.sql), with the program's connection pointed at it as frmMain's
''' start-up does, under the ja-JP culture the program's start-up requires.
''' </summary>
Public Class ShippedDatabase
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "symeren-data-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _culture As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ja-JP")
        ShippedSchema.CreateDatabase(Folder)
    End Sub

    ''' <summary>Runs a statement of test data on the database file, its values as parameters.</summary>
    Public Sub Seed(sql As String, ParamArray values() As Object)
        Using con As New SqliteConnection("Data Source=" & Path.Combine(Folder, "SymerenDatabase.mdb") & ";Version=3")
            con.Open()
            Using cmd As New SqliteCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.Add(New SqliteParameter("@p" & i, values(i)))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Symeren.UtilSymeren.myConnection.State = ConnectionState.Open Then Symeren.UtilSymeren.myConnection.Close()
        Thread.CurrentThread.CurrentCulture = _culture
        DeleteFolders(Folder)
    End Sub
End Class
