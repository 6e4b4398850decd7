' Stand-in for JRO.JetEngine (COM "Microsoft Jet and Replication Objects 2.6"), which only Windows
' has: CompactDatabase writes a compacted copy of the database, which here is the SQLite file the
' OleDb stand-in opens, with SQLite's VACUUM INTO. Like Jet it refuses a destination that exists.
Imports System.IO
Imports System.Data.OleDb
Imports Mono.Data.Sqlite

Namespace JRO

    <Runtime.InteropServices.ProgId("JRO.JetEngine")>
    Public Class JetEngine

        Public Sub CompactDatabase(SourceConnection As String, Destconnection As String)
            Dim source As String = OleDbConnection.LocalPath(New OleDbConnection(SourceConnection).DataSource)
            Dim dest As String = OleDbConnection.LocalPath(New OleDbConnection(Destconnection).DataSource)
            If Not File.Exists(source) Then
                Throw New OleDbException("ファイル '" & source & "' が見つかりませんでした。")
            End If
            If File.Exists(dest) Then
                Throw New OleDbException("データベース '" & dest & "' は既に存在します。")
            End If
            Using con As New SqliteConnection("Data Source=" & source & ";Version=3;Default Timeout=30")
                con.Open()
                Using cmd As New SqliteCommand("VACUUM INTO @dest", con)
                    cmd.Parameters.Add(New SqliteParameter("@dest", dest))
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex As SqliteException
                        Throw OleDbException.FromSqlite(ex, "")
                    End Try
                End Using
            End Using
        End Sub

    End Class

End Namespace
