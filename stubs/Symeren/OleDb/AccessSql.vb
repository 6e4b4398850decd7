' Stand-in for the Jet OLE DB provider's SQL dialect: Jet is not to be had here, so the OleDb
' stand-in hands each statement on to SQLite after the few rewrites SQLite's dialect needs.
' Text inside quotes and [bracketed names] is left alone (SQLite reads [names] itself), except
' that quoted dates are stored in one sortable form, 'yyyy-MM-dd HH:mm:ss', as Jet stores them
' as dates whatever their written form.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace System.Data.OleDb

    ''' <summary>One statement as SQLite takes it, or a column check standing for Jet's ALTER COLUMN.</summary>
    Friend Class SqliteStatement
        Public Text As String
        ''' <summary>ALTER COLUMN: SQLite's columns take any type, so only the table and column are checked.</summary>
        Public CheckTable As String
        Public CheckColumn As String
    End Class

    Friend NotInheritable Class AccessSql

        Private Sub New()
        End Sub

        Private Shared ReadOnly DateText As New Regex(
            "^\s*(?:(?<y>\d{4})/(?<m>\d{1,2})/(?<d>\d{1,2})|(?<m>\d{1,2})/(?<d>\d{1,2})/(?<y>\d{4}))" &
            "(?:\s+(?<h>\d{1,2}):(?<n>\d{2})(?::(?<s>\d{2}))?)?\s*$")
        Private Shared ReadOnly TimeText As New Regex("^\s*(?<h>\d{1,2}):(?<n>\d{2})(?::(?<s>\d{2}))?\s*$")

        ''' <summary>Turns one Access statement into the SQLite statements that do its work.</summary>
        Public Shared Function Translate(sql As String) As List(Of SqliteStatement)
            Dim code As String = Rewrite(sql.Trim())
            code = code.TrimEnd(";"c, " "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab)
            Dim result As New List(Of SqliteStatement)

            ' ALTER TABLE t ALTER COLUMN c type: a check that t.c exists.
            Dim m As Match = Regex.Match(code, "^ALTER\s+TABLE\s+(?<t>\[[^\]]+\]|\S+)\s+ALTER\s+COLUMN\s+(?<c>\[[^\]]+\]|\S+)", RegexOptions.IgnoreCase)
            If m.Success Then
                result.Add(New SqliteStatement With {.CheckTable = m.Groups("t").Value, .CheckColumn = m.Groups("c").Value})
                Return result
            End If

            ' ALTER TABLE t ADD [COLUMN] a type, b type: SQLite adds one column per statement.
            m = Regex.Match(code, "^ALTER\s+TABLE\s+(?<t>\[[^\]]+\]|\S+)\s+ADD\s+(?:COLUMN\s+)?(?<cols>.+)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then
                For Each col As String In SplitTopLevel(m.Groups("cols").Value)
                    result.Add(New SqliteStatement With {.Text = "ALTER TABLE " & m.Groups("t").Value & " ADD COLUMN " & col.Trim()})
                Next
                Return result
            End If

            result.Add(New SqliteStatement With {.Text = code})
            Return result
        End Function

        ''' <summary>Rewrites the parts outside quotes and brackets, and the date literals.</summary>
        Private Shared Function Rewrite(sql As String) As String
            ' Pass 1: cut into pieces; quoted text and bracketed names are kept, #dates# become quoted.
            Dim sb As New StringBuilder()
            Dim literals As New List(Of String)
            Dim i As Integer = 0
            Dim paramNo As Integer = 0
            While i < sql.Length
                Dim ch As Char = sql(i)
                If ch = "'"c OrElse ch = """"c Then
                    Dim j As Integer = i + 1
                    Dim text As New StringBuilder()
                    While j < sql.Length
                        If sql(j) = ch Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = ch Then
                                text.Append(ch) : j += 2 : Continue While
                            End If
                            Exit While
                        End If
                        text.Append(sql(j)) : j += 1
                    End While
                    literals.Add(QuoteLiteral(text.ToString(), True))
                    sb.Append(ChrW(&HE000)).Append(literals.Count - 1).Append(ChrW(&HE001))
                    i = Math.Min(j + 1, sql.Length)
                ElseIf ch = "["c Then
                    Dim j As Integer = sql.IndexOf("]"c, i)
                    If j < 0 Then j = sql.Length - 1
                    literals.Add("[" & NarrowName(sql.Substring(i + 1, j - i - 1)) & "]")
                    sb.Append(ChrW(&HE000)).Append(literals.Count - 1).Append(ChrW(&HE001))
                    i = j + 1
                ElseIf ch = "#"c AndAlso sql.IndexOf("#"c, i + 1) > i Then
                    Dim j As Integer = sql.IndexOf("#"c, i + 1)
                    literals.Add(QuoteLiteral(sql.Substring(i + 1, j - i - 1), False))
                    sb.Append(ChrW(&HE000)).Append(literals.Count - 1).Append(ChrW(&HE001))
                    i = j + 1
                ElseIf ch = "?"c Then
                    ' OLE DB parameters are by position: they become named ones bound in order.
                    paramNo += 1
                    sb.Append("@p").Append(paramNo)
                    i += 1
                Else
                    sb.Append(ch) : i += 1
                End If
            End While

            Dim code As String = NarrowName(sb.ToString())
            ' Jet's True/False are -1/0; SQLite's booleans are 1/0 and both read back as Boolean.
            code = Regex.Replace(code, "\bTrue\b", "1", RegexOptions.IgnoreCase)
            code = Regex.Replace(code, "\bFalse\b", "0", RegexOptions.IgnoreCase)
            ' FROM(table) -> FROM table
            code = Regex.Replace(code, "\bFROM\s*\(\s*([\w\uE000-\uE001]+)\s*\)", "FROM $1", RegexOptions.IgnoreCase)
            ' Delete * From t / DELETE t.col FROM t -> DELETE FROM t
            code = Regex.Replace(code, "^\s*DELETE\s+(?!FROM\b)[^\uE000]*?\bFROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            ' UPDATE t SET t.a = 1 -> UPDATE t SET a = 1 (SQLite names SET columns bare)
            Dim upd As Match = Regex.Match(code, "^(\s*UPDATE\s+\S+\s+SET\s)(.*?)(\sWHERE\s.*)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If upd.Success Then
                code = upd.Groups(1).Value &
                    Regex.Replace(upd.Groups(2).Value, "(?<![\w.\uE001])(?:[A-Za-z_]\w*|\uE000\d+\uE001)\.(?=[A-Za-z_\uE000])", "") &
                    upd.Groups(3).Value
            End If
            ' SELECT TOP n ... -> SELECT ... LIMIT n
            Dim top As Match = Regex.Match(code, "^\s*SELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If top.Success Then
                code = "SELECT " & top.Groups(1).Value & code.Substring(top.Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups(2).Value
            End If
            ' Access DDL: an AutoNumber column is SQLite's integer key.
            code = Regex.Replace(code, "\b(Counter|AutoIncrement)(\s*\(\s*\d+\s*(,\s*\d+\s*)?\))?", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)

            ' Pass 2: put the kept pieces back.
            Return Regex.Replace(code, "\uE000(\d+)\uE001", Function(mm) literals(Integer.Parse(mm.Groups(1).Value)))
        End Function

        ''' <summary>Full-width letters and digits in names read as their ASCII forms, as Jet's names compare.</summary>
        Private Shared Function NarrowName(s As String) As String
            Dim sb As New StringBuilder(s.Length)
            For Each c As Char In s
                If (c >= ChrW(&HFF10) AndAlso c <= ChrW(&HFF19)) OrElse (c >= ChrW(&HFF21) AndAlso c <= ChrW(&HFF3A)) OrElse (c >= ChrW(&HFF41) AndAlso c <= ChrW(&HFF5A)) Then
                    sb.Append(ChrW(AscW(c) - &HFEE0))
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Quotes a literal for SQLite; a date becomes 'yyyy-MM-dd HH:mm:ss' (a bare time takes Jet's day 1899-12-30).</summary>
        Private Shared Function QuoteLiteral(text As String, quoted As Boolean) As String
            Dim d As Date
            If TryDate(text, d) Then
                Return "'" & d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
            End If
            If Not quoted Then
                Dim parsed As Date
                If Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, parsed) Then
                    Return "'" & parsed.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
                End If
            End If
            Return "'" & text.Replace("'", "''") & "'"
        End Function

        Friend Shared Function TryDate(text As String, ByRef value As Date) As Boolean
            Dim m As Match = DateText.Match(text)
            Try
                If m.Success Then
                    value = New Date(CInt(m.Groups("y").Value), CInt(m.Groups("m").Value), CInt(m.Groups("d").Value),
                                     If(m.Groups("h").Success, CInt(m.Groups("h").Value), 0),
                                     If(m.Groups("n").Success, CInt(m.Groups("n").Value), 0),
                                     If(m.Groups("s").Success, CInt(m.Groups("s").Value), 0))
                    Return True
                End If
                m = TimeText.Match(text)
                If m.Success Then
                    value = New Date(1899, 12, 30, CInt(m.Groups("h").Value), CInt(m.Groups("n").Value),
                                     If(m.Groups("s").Success, CInt(m.Groups("s").Value), 0))
                    Return True
                End If
            Catch ex As ArgumentOutOfRangeException
            End Try
            Return False
        End Function

        ''' <summary>Splits "a MEMO, [B] MEMO" at the commas outside parentheses.</summary>
        Private Shared Function SplitTopLevel(s As String) As List(Of String)
            Dim parts As New List(Of String)
            Dim depth As Integer = 0
            Dim start As Integer = 0
            For k As Integer = 0 To s.Length - 1
                Select Case s(k)
                    Case "("c : depth += 1
                    Case ")"c : depth -= 1
                    Case ","c
                        If depth = 0 Then parts.Add(s.Substring(start, k - start)) : start = k + 1
                End Select
            Next
            parts.Add(s.Substring(start))
            Return parts
        End Function

    End Class

End Namespace
