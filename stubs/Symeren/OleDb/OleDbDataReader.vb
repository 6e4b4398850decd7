' Stand-in for System.Data.OleDb.OleDbDataReader: reads the rows SQLite returns. Jet returns a
' date column's value as a Date; a stored text SQLite cannot read as a date comes back as NULL
' rather than failing the whole read.
Imports System.Collections
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly _inner As SqliteDataReader
        Private ReadOnly _command As SqliteCommand
        Private ReadOnly _behavior As CommandBehavior
        Private ReadOnly _connection As OleDbConnection
        Private _closed As Boolean

        Friend Sub New(inner As SqliteDataReader, command As SqliteCommand, behavior As CommandBehavior, connection As OleDbConnection)
            _inner = inner
            _command = command
            _behavior = behavior
            _connection = connection
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                If _inner Is Nothing Then Return 0
                Return _inner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                If _inner Is Nothing Then Return False
                Return _inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _closed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                If _inner Is Nothing Then Return 0
                Return _inner.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Sub Close()
            If _closed Then Return
            _closed = True
            If _inner IsNot Nothing Then _inner.Close()
            If _command IsNot Nothing Then _command.Dispose()
            If (_behavior And CommandBehavior.CloseConnection) <> 0 AndAlso _connection IsNot Nothing Then _connection.Close()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Function Read() As Boolean
            If _inner Is Nothing Then Return False
            Return _inner.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            ' Only the first result set is ever read, so this always returns False, whereas the
            ' real reader moves on to the command's next result when there is one.
            Return False
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return _inner.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return _inner.GetOrdinal(name)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return _inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return _inner.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return _inner.GetSchemaTable()
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            ' A value that GetValue turns into DBNull because it cannot be read also counts as
            ' null here, even though a value is stored.
            Return TypeOf GetValue(ordinal) Is DBNull
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            If _inner.IsDBNull(ordinal) Then Return DBNull.Value
            Try
                Return _inner.GetValue(ordinal)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Dim text As String
                Try
                    text = _inner.GetString(ordinal)
                Catch
                    Return DBNull.Value
                End Try
                Dim t As Type = GetFieldType(ordinal)
                If t Is GetType(Date) Then
                    Dim d As Date
                    If AccessSql.TryDate(text, d) OrElse Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
                    Return DBNull.Value
                End If
                ' For any other column type, the text is converted with the invariant culture, and
                ' a value that still won't convert reads as DBNull, whereas the real reader never
                ' turns a stored value into DBNull.
                Try
                    Return Convert.ChangeType(text, t, CultureInfo.InvariantCulture)
                Catch
                    Return DBNull.Value
                End Try
            End Try
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For k As Integer = 0 To n - 1
                values(k) = GetValue(k)
            Next
            Return n
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return _inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return _inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return _inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me, (_behavior And CommandBehavior.CloseConnection) <> 0)
        End Function

    End Class

End Namespace
