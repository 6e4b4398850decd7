' Stand-in for System.Data.SqlClient (SqlConnection, SqlCommand, SqlDataAdapter, SqlException):
' the vendor's SQL Server is the program's licence server, and this stand-in always refuses.
' Open throws the error a refused connection gives, whatever the connection string; it holds no
' key or account and makes no network call. Commands need an open connection, so none runs.

Namespace System.Data.SqlClient

    <Serializable>
    Public NotInheritable Class SqlException
        Inherits Runtime.InteropServices.ExternalException

        Friend Sub New(message As String)
            MyBase.New(message, &H80131904)
        End Sub

        ''' <summary>The SQL Server error number (-1: no server reached).</summary>
        Public ReadOnly Property Number As Integer
            Get
                Return -1
            End Get
        End Property
    End Class

    Public NotInheritable Class SqlConnection
        Implements IDisposable

        Private _state As ConnectionState = ConnectionState.Closed

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                Return _state
            End Get
        End Property

        ''' <summary>The licence server refuses every connection.</summary>
        Public Sub Open()
            Throw New SqlException("SQL Server への接続を確立しているときにネットワーク関連またはインスタンス固有のエラーが発生しました。" &
                                   "サーバーが見つからないかアクセスできません。(provider: TCP Provider, error: 0 - 対象のコンピューターによって拒否されたため、接続できませんでした。)")
        End Sub

        Public Sub Close()
            _state = ConnectionState.Closed
        End Sub

        Public Function CreateCommand() As SqlCommand
            Return New SqlCommand("", Me)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public NotInheritable Class SqlCommand
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As SqlConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property CommandText As String = ""
        Public Property Connection As SqlConnection

        Public Function ExecuteNonQuery() As Integer
            Throw NotOpen()
        End Function

        Public Function ExecuteScalar() As Object
            Throw NotOpen()
        End Function

        Friend Shared Function NotOpen() As InvalidOperationException
            Return New InvalidOperationException("ExecuteNonQuery には開いていて使用可能な Connection が必要です。接続の現在の状態は終了しています。")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class SqlDataAdapter
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As SqlCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Property SelectCommand As SqlCommand

        ''' <summary>Fill opens a closed connection first, which the licence server refuses.</summary>
        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            If SelectCommand Is Nothing OrElse SelectCommand.Connection Is Nothing Then Throw SqlCommand.NotOpen()
            SelectCommand.Connection.Open()
            Return 0
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
