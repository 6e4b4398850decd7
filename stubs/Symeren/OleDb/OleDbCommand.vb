' Stand-in for System.Data.OleDb.OleDbCommand: runs the Access SQL text on the SQLite database of
' its OleDbConnection stand-in, after AccessSql's rewrites; "?" parameters bind by position.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private _connection As OleDbConnection
        Private ReadOnly _parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            _connection = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

        Public Shadows Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
            Set(value As OleDbConnection)
                _connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                _connection = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        ''' <summary>
        ''' The transaction set here is never handed to the SQLite command, so it neither scopes nor
        ''' checks the statement, whereas the OleDb provider throws when the connection has a
        ''' pending local transaction and this property is not set to it.
        ''' </summary>
        Protected Overrides Property DbTransaction As DbTransaction

        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Dim total As Integer = 0
            Dim statements As List(Of SqliteStatement) = AccessSql.Translate(CommandText)
            For Each st As SqliteStatement In statements
                Using cmd As SqliteCommand = Build(st)
                    If cmd IsNot Nothing Then total += Run(Function() cmd.ExecuteNonQuery())
                End Using
            Next
            Return total
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Dim result As Object = Nothing
            Using reader As DbDataReader = ExecuteDbDataReader(CommandBehavior.Default)
                If reader.Read() AndAlso reader.FieldCount > 0 Then result = reader.GetValue(0)
            End Using
            Return result
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return DirectCast(ExecuteDbDataReader(CommandBehavior.Default), OleDbDataReader)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Return DirectCast(ExecuteDbDataReader(behavior), OleDbDataReader)
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Dim statements As List(Of SqliteStatement) = AccessSql.Translate(CommandText)
            ' A statement split in several (ALTER TABLE ... ADD a, b) runs all but the last first.
            For k As Integer = 0 To statements.Count - 2
                Using cmd As SqliteCommand = Build(statements(k))
                    If cmd IsNot Nothing Then Run(Function() cmd.ExecuteNonQuery())
                End Using
            Next
            Dim last As SqliteCommand = Build(statements(statements.Count - 1))
            If last Is Nothing Then Return New OleDbDataReader(Nothing, Nothing, behavior, _connection)
            Dim inner As SqliteDataReader = Run(Function() last.ExecuteReader(behavior And Not CommandBehavior.CloseConnection))
            Return New OleDbDataReader(inner, last, behavior, _connection)
        End Function

        ''' <summary>The SQLite command for one statement; Nothing for a column check that passed.</summary>
        Private Function Build(st As SqliteStatement) As SqliteCommand
            If _connection Is Nothing OrElse _connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("ExecuteReader には開いていて使用可能な Connection が必要です。接続の現在の状態は終了しています。")
            End If
            If st.CheckTable IsNot Nothing Then
                Using check As New SqliteCommand("SELECT " & st.CheckColumn & " FROM " & st.CheckTable & " LIMIT 0", _connection.Inner)
                    Run(Function() check.ExecuteNonQuery())
                End Using
                Return Nothing
            End If
            Dim cmd As New SqliteCommand(st.Text, _connection.Inner)
            cmd.CommandTimeout = CommandTimeout
            For k As Integer = 0 To _parameters.Count - 1
                If st.Text.Contains("@p" & (k + 1)) Then
                    Dim v As Object = _parameters(k).Value
                    ' A Date value is bound as 'yyyy-MM-dd HH:mm:ss' text, the form AccessSql
                    ' gives date literals, rather than as a date type as OleDb binds it.
                    If TypeOf v Is Date Then v = DirectCast(v, Date).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                    cmd.Parameters.Add(New SqliteParameter("@p" & (k + 1), If(v Is Nothing, DBNull.Value, v)))
                End If
            Next
            Return cmd
        End Function

        Private Function Run(Of T)(work As Func(Of T)) As T
            Try
                Return work()
            Catch ex As SqliteException
                Throw OleDbException.FromSqlite(ex, CommandText)
            End Try
        End Function

    End Class

End Namespace
