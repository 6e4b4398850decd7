' Stand-in for System.Data.OleDb.OleDbException: the error SQLite reports, in the wording of the
' Japanese Jet engine, because the program picks its reaction by Jet's message text
' (「クエリ式」 no retry, 「値が重複している」 duplicate, 「が見つかりませんでした」 missing file).
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    <Serializable>
    Public NotInheritable Class OleDbException
        Inherits ExternalException

        Public Sub New(message As String)
            MyBase.New(message, &H80004005)
        End Sub

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Friend Shared Function FromSqlite(ex As SqliteException, sql As String) As OleDbException
            Dim msg As String = ex.Message.Replace(vbCr, " ").Replace(vbLf, " ")
            Dim m As Match
            Dim jet As String
            m = Regex.Match(msg, "no such table: (\S+)")
            If m.Success Then
                jet = "Microsoft Jet データベース エンジンは、入力テーブルまたはクエリ '" & m.Groups(1).Value & "' を見つけることができませんでした。"
            ElseIf Regex.IsMatch(msg, "has no column named (\S+)") Then
                jet = "INSERT INTO ステートメントに、次の不明なフィールド名が含まれています: '" & Regex.Match(msg, "has no column named (\S+)").Groups(1).Value & "'。"
            ElseIf msg.Contains("no such column") Then
                jet = "1 つ以上の必要なパラメータの値が設定されていません。"
            ElseIf msg.Contains("UNIQUE constraint") OrElse msg.Contains("PRIMARY KEY") OrElse msg.Contains("is not unique") Then
                jet = "インデックス、主キー、またはリレーションシップで値が重複しているので、テーブルを変更できませんでした。"
            ElseIf Regex.IsMatch(msg, "duplicate column name: (\S+)") Then
                jet = "フィールド '" & Regex.Match(msg, "duplicate column name: (\S+)").Groups(1).Value & "' は既にテーブルに定義されています。"
            ElseIf Regex.IsMatch(msg, "table (\S+) already exists") Then
                jet = "テーブル '" & Regex.Match(msg, "table (\S+) already exists").Groups(1).Value & "' は既に存在します。"
            ElseIf msg.Contains("locked") OrElse msg.Contains("busy") Then
                jet = "ファイルは既に使用されています。"
            ElseIf msg.Contains("syntax error") OrElse msg.Contains("incomplete input") OrElse msg.Contains("no such function") OrElse msg.Contains("misuse") Then
                jet = "クエリ式 '" & sql & "' の構文エラー: 演算子がありません。"
            ElseIf msg.Contains("not a database") OrElse msg.Contains("malformed") Then
                jet = "データベース形式 '' を認識できません。"
            Else
                jet = "予期しないエラーです。"
            End If
            ' Unlike Jet's own message, this one ends with SQLite's text in parentheses, and the
            ' SqliteException is kept as InnerException.
            Return New OleDbException(jet & " (" & msg & ")", ex)
        End Function

    End Class

End Namespace
