' Stand-in for System.Data.OleDb.OleDbConnection: Jet OLE DB (Microsoft.Jet.OLEDB.4.0) runs only on
' Windows, so this opens the file named by the connection string's Data Source as an SQLite
' database through Mono.Data.Sqlite. The .mdb is made from the schema shipped as SQL text
' (Symeren/Database/SymerenDatabase.sql).
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Private _inner As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                If State = ConnectionState.Open Then
                    Throw New InvalidOperationException("ConnectionString プロパティは変更できません。接続の現在の状態は開いています。")
                End If
                _connectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>The Data Source of the connection string, as a path of this machine.</summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                For Each part As String In _connectionString.Split(";"c)
                    Dim eq As Integer = part.IndexOf("="c)
                    If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                        Return part.Substring(eq + 1).Trim().Trim(""""c)
                    End If
                Next
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' The version text is fixed and is returned even while the connection is closed,
                ' whereas the real OleDbConnection reads it from the provider and throws
                ' InvalidOperationException when the connection is closed.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If _inner Is Nothing Then Return ConnectionState.Closed
                Return _inner.State
            End Get
        End Property

        Friend ReadOnly Property Inner As SqliteConnection
            Get
                Return _inner
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then
                Throw New InvalidOperationException("接続は既に開いています。")
            End If
            Dim path As String = LocalPath(DataSource)
            If path = "" OrElse Not File.Exists(path) Then
                Throw New OleDbException("ファイル '" & DataSource & "' が見つかりませんでした。")
            End If
            _inner = New SqliteConnection("Data Source=" & path & ";Version=3;Default Timeout=30")
            Try
                _inner.Open()
            Catch ex As SqliteException
                _inner.Dispose()
                _inner = Nothing
                Throw OleDbException.FromSqlite(ex, "")
            End Try
        End Sub

        Public Overrides Sub Close()
            If _inner IsNot Nothing Then
                _inner.Close()
                _inner.Dispose()
                _inner = Nothing
            End If
        End Sub

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' Transactions are not offered here, so BeginTransaction always throws
            ' NotSupportedException, whereas the real OleDbConnection starts an OleDbTransaction
            ' on an open connection.
            Throw New NotSupportedException()
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Windows paths (backslashes) as a path here; Windows file names ignore case, so a file
        ''' that differs only in case is found too (SymerenDataBase.mdb / SymerenDatabase.mdb).
        ''' </summary>
        Friend Shared Function LocalPath(source As String) As String
            If source = "" Then Return ""
            Dim p As String = source
            If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
            If File.Exists(p) Then Return p
            Dim dir As String = Path.GetDirectoryName(p)
            If dir = "" Then dir = "."
            If Directory.Exists(dir) Then
                Dim name As String = Path.GetFileName(p)
                For Each f As String In Directory.GetFiles(dir)
                    If String.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase) Then Return f
                Next
            End If
            Return p
        End Function

    End Class

End Namespace
