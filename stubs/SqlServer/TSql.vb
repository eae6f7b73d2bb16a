' Stand-in for SQL Server: turns the T-SQL that the suite sends into SQLite SQL (only what the
' code's SQL uses: TOP, table hints, [names], dbo., N'', ISNULL, LEFT/RIGHT, CONVERT/CAST,
' DATEADD/DATEDIFF/DATEPART, @@IDENTITY, string + and the CREATE TABLE forms of db/schema.sql), and
' the calls of the schema's stored procedures, whose body runs with the arguments as parameters.
Imports System.Text

Module TSql

    Friend Enum TK
        Ws
        Str
        Ident
        Bracket
        Num
        Var
        Op
    End Enum

    Friend Class Token
        Public Kind As TK
        Public Text As String
        Public Sub New(k As TK, t As String)
            Kind = k : Text = t
        End Sub
        Public Function [Is](s As String) As Boolean
            Return (Kind = TK.Ident OrElse Kind = TK.Op) AndAlso String.Equals(Text, s, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>Column names that hold text in every table of the schema (for string +).</summary>
    Private ReadOnly TextColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly TextTypes As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"char", "varchar", "nvarchar", "nchar", "text", "ntext"}
    Private ReadOnly StringFunctions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "CONVERT_", "CHAR", "NCHAR", "LEFT_", "RIGHT_", "SUBSTRING", "SUBSTR", "LTRIM", "RTRIM", "UPPER", "LOWER", "REPLACE", "REPLICATE", "SPACE", "NEWID", "TRIM"}
    ''' <summary>
    ''' These locking hints are removed from the statement, so none of them takes effect, and
    ''' SQLite's own locking applies instead.
    ''' </summary>
    Private ReadOnly Hints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"NOLOCK", "READUNCOMMITTED", "ROWLOCK", "UPDLOCK", "READPAST", "HOLDLOCK", "TABLOCK", "XLOCK", "NOWAIT"}
    Private ReadOnly ChainBreakers As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        ",", ";", "=", "<", ">", "<=", ">=", "<>", "!=", "AS", "FROM", "WHERE", "AND", "OR", "THEN", "ELSE", "WHEN", "END", "ON", "SET", "VALUES", "SELECT", "LIKE", "IN", "BY", "CASE", "NOT", "IS", "JOIN"}

    ''' <summary>The schema's stored procedures (CREATE PROCEDURE name @p type, ... AS body): parameters and body.</summary>
    Friend ReadOnly Procedures As New Dictionary(Of String, KeyValuePair(Of List(Of String), String))(StringComparer.OrdinalIgnoreCase)

    Sub LoadProcedures(schema As String)
        For Each m As RegularExpressions.Match In RegularExpressions.Regex.Matches(schema, "^CREATE\s+PROCEDURE\s+(\w+)(.*?)^AS\s(.*?)^GO\b", RegularExpressions.RegexOptions.Singleline Or RegularExpressions.RegexOptions.Multiline Or RegularExpressions.RegexOptions.IgnoreCase)
            Dim names As List(Of String) = RegularExpressions.Regex.Matches(m.Groups(2).Value, "@\w+").Cast(Of RegularExpressions.Match).Select(Function(n) n.Value.ToUpperInvariant()).ToList()
            Procedures(m.Groups(1).Value) = New KeyValuePair(Of List(Of String), String)(names, m.Groups(3).Value)
        Next
    End Sub

    Sub LoadTextColumns(schema As String)
        Dim nonText As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each line As String In schema.Split(ControlChars.Lf)
            Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(line, "^\s*\[?(\w+)\]?\s+(\w+)")
            If Not m.Success OrElse m.Groups(1).Value.Equals("CREATE", StringComparison.OrdinalIgnoreCase) Then Continue For
            If TextTypes.Contains(m.Groups(2).Value) Then TextColumns.Add(m.Groups(1).Value) Else nonText.Add(m.Groups(1).Value)
        Next
        ' Text-ness is decided by column name across all tables: a name that is text in one table
        ' but not in another counts as non-text everywhere, so a + beside it stays numeric unless
        ' another operand is a string, while SQL Server goes by each column's own type.
        TextColumns.ExceptWith(nonText)
    End Sub

    Friend Function Tokenize(sql As String) As List(Of Token)
        Dim l As New List(Of Token)
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            Dim j As Integer = i + 1
            If Char.IsWhiteSpace(c) Then
                While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j)) : j += 1 : End While
                l.Add(New Token(TK.Ws, " "))
            ElseIf c = "-"c AndAlso j < sql.Length AndAlso sql(j) = "-"c Then
                While j < sql.Length AndAlso sql(j) <> ControlChars.Lf : j += 1 : End While
                l.Add(New Token(TK.Ws, " "))
            ElseIf c = "/"c AndAlso j < sql.Length AndAlso sql(j) = "*"c Then
                Dim e As Integer = sql.IndexOf("*/", j + 1, StringComparison.Ordinal)
                j = If(e < 0, sql.Length, e + 2)
                l.Add(New Token(TK.Ws, " "))
            ElseIf c = "'"c Then
                While j < sql.Length
                    If sql(j) = "'"c Then
                        If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then j += 2 : Continue While
                        j += 1 : Exit While
                    End If
                    j += 1
                End While
                l.Add(New Token(TK.Str, sql.Substring(i, j - i)))
            ElseIf c = "["c Then
                Dim e As Integer = sql.IndexOf("]"c, j)
                j = If(e < 0, sql.Length, e + 1)
                l.Add(New Token(TK.Bracket, sql.Substring(i, j - i)))
            ElseIf c = """"c Then
                Dim e As Integer = sql.IndexOf(""""c, j)
                j = If(e < 0, sql.Length, e + 1)
                l.Add(New Token(TK.Bracket, "[" & sql.Substring(i + 1, j - i - 2) & "]"))
            ElseIf c = "@"c Then
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "@"c) : j += 1 : End While
                l.Add(New Token(TK.Var, sql.Substring(i, j - i).ToUpperInvariant()))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < sql.Length AndAlso Char.IsDigit(sql(j))) Then
                While j < sql.Length AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c) : j += 1 : End While
                l.Add(New Token(TK.Num, sql.Substring(i, j - i)))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "$"c OrElse sql(j) = "#"c) : j += 1 : End While
                l.Add(New Token(TK.Ident, sql.Substring(i, j - i)))
            Else
                If j < sql.Length AndAlso {"<>", "<=", ">=", "!=", "||"}.Contains(sql.Substring(i, 2)) Then j += 1
                l.Add(New Token(TK.Op, sql.Substring(i, j - i)))
            End If
            i = j
        End While
        Return l
    End Function

    ''' <summary>Index of the next token that is not white space, or -1.</summary>
    Private Function NextSig(l As List(Of Token), i As Integer) As Integer
        For k As Integer = i + 1 To l.Count - 1
            If l(k).Kind <> TK.Ws Then Return k
        Next
        Return -1
    End Function

    Private Function PrevSig(l As List(Of Token), i As Integer) As Integer
        For k As Integer = i - 1 To 0 Step -1
            If l(k).Kind <> TK.Ws Then Return k
        Next
        Return -1
    End Function

    Private Function MatchParen(l As List(Of Token), open As Integer) As Integer
        Dim depth As Integer = 0
        For k As Integer = open To l.Count - 1
            If l(k).Is("(") Then depth += 1
            If l(k).Is(")") Then
                depth -= 1
                If depth = 0 Then Return k
            End If
        Next
        Return l.Count - 1
    End Function

    Private Function OpenOf(l As List(Of Token), close As Integer) As Integer
        Dim depth As Integer = 0
        For k As Integer = close To 0 Step -1
            If l(k).Is(")") Then depth += 1
            If l(k).Is("(") Then
                depth -= 1
                If depth = 0 Then Return k
            End If
        Next
        Return 0
    End Function

    ''' <summary>Splits a T-SQL batch into SQLite statements (empty ones and SET options dropped).</summary>
    Function Translate(sql As String, Optional schemaMode As Boolean = False) As List(Of String)
        Dim result As New List(Of String)
        Dim all As List(Of Token) = Tokenize(sql)
        Dim stmt As New List(Of Token)
        Dim depth As Integer = 0
        For k As Integer = 0 To all.Count
            ' GO ends a statement here when it stands between white space; SQL Server itself
            ' rejects GO, and only client tools split batches on it.
            Dim isEnd As Boolean = k = all.Count OrElse all(k).Is(";") OrElse
                (all(k).Is("GO") AndAlso (k = 0 OrElse all(k - 1).Kind = TK.Ws) AndAlso (k + 1 = all.Count OrElse all(k + 1).Kind = TK.Ws))
            If Not isEnd AndAlso depth = 0 AndAlso StartsNewStatement(stmt, all(k)) Then
                Dim s0 As String = TranslateStatement(stmt)
                If s0 <> "" Then result.Add(s0)
                stmt = New List(Of Token)
            End If
            If Not isEnd Then
                If all(k).Is("(") Then depth += 1
                If all(k).Is(")") Then depth -= 1
                stmt.Add(all(k))
                Continue For
            End If
            Dim s As String = TranslateStatement(stmt)
            If s <> "" Then result.Add(s)
            stmt = New List(Of Token)
            depth = 0
        Next
        Return result
    End Function

    ''' <summary>
    ''' T-SQL needs no ";" between statements: a top-level SET outside an UPDATE, or a statement
    ''' keyword after a complete INSERT ... VALUES, UPDATE, DELETE or SELECT, starts a new one.
    ''' </summary>
    Private Function StartsNewStatement(stmt As List(Of Token), t As Token) As Boolean
        Dim first As Integer = NextSig(stmt, -1)
        If first < 0 OrElse t.Kind <> TK.Ident Then Return False
        Dim head As Token = stmt(first)
        If t.Is("SET") Then Return Not head.Is("UPDATE")
        If Not (t.Is("SELECT") OrElse t.Is("INSERT") OrElse t.Is("UPDATE") OrElse t.Is("DELETE") OrElse t.Is("DECLARE") OrElse t.Is("EXEC")) Then Return False
        Dim prev As Integer = PrevSig(stmt, stmt.Count)
        If prev >= 0 AndAlso (stmt(prev).Is("UNION") OrElse stmt(prev).Is("ALL") OrElse stmt(prev).Is("EXCEPT") OrElse stmt(prev).Is("INTERSECT")) Then Return False
        If head.Is("INSERT") Then Return t.Is("SELECT") = False OrElse stmt.Any(Function(x) x.Is("VALUES"))
        Return head.Is("UPDATE") OrElse head.Is("DELETE") OrElse head.Is("SELECT") OrElse head.Is("SET") OrElse head.Is("DECLARE")
    End Function

    Private Function TranslateStatement(l As List(Of Token)) As String
        Dim first As Integer = NextSig(l, -1)
        If first < 0 Then Return ""
        If l(first).Is("CREATE") AndAlso NextSig(l, first) > 0 AndAlso l(NextSig(l, first)).Is("PROCEDURE") Then Return ""
        ' SET options such as NOCOUNT or ANSI_NULLS are discarded without being run, so they
        ' change nothing here.
        If l(first).Is("SET") Then
            Dim n As Integer = NextSig(l, first)
            If n >= 0 AndAlso l(n).Kind = TK.Ident AndAlso Not l(n).Text.StartsWith("@") Then Return ""
        End If
        If l(first).Is("INSERT") Then
            Dim n As Integer = NextSig(l, first)
            If n >= 0 AndAlso Not l(n).Is("INTO") Then l.Insert(n, New Token(TK.Ident, "INTO ")) : l.Insert(n + 1, New Token(TK.Ws, " "))
        End If
        If l(first).Is("DELETE") Then
            Dim n As Integer = NextSig(l, first)
            If n >= 0 AndAlso Not l(n).Is("FROM") Then l.Insert(n, New Token(TK.Ident, "FROM")) : l.Insert(n + 1, New Token(TK.Ws, " "))
        End If
        If l(first).Is("SELECT") Then
            ' SELECT ... INTO table FROM ... becomes CREATE TABLE table AS SELECT ... FROM ...
            Dim depth As Integer = 0
            For k As Integer = first To l.Count - 1
                If l(k).Is("(") Then depth += 1
                If l(k).Is(")") Then depth -= 1
                If depth = 0 AndAlso l(k).Is("FROM") Then Exit For
                If depth = 0 AndAlso l(k).Is("INTO") Then
                    Dim n As Integer = NextSig(l, k)
                    Dim table As String = l(n).Text
                    l.RemoveRange(k, n - k + 1)
                    ' SQLite's CREATE TABLE AS gives the new table no IDENTITY column, while SQL
                    ' Server's SELECT INTO copies the IDENTITY property from a source identity
                    ' column.
                    l.Insert(first, New Token(TK.Ident, "CREATE TABLE " & table & " AS "))
                    Exit For
                End If
            Next
        End If
        Dim isCreate As Boolean = l(first).Is("CREATE")

        ' N'text', table hints, dbo., functions and types
        Dim i As Integer = 0
        While i < l.Count
            Dim t As Token = l(i)
            Dim n As Integer = NextSig(l, i)
            If t.Kind = TK.Ident AndAlso t.Text = "N" AndAlso i + 1 < l.Count AndAlso l(i + 1).Kind = TK.Str Then
                l.RemoveAt(i) : Continue While
            End If
            If t.Is("WITH") AndAlso n >= 0 AndAlso l(n).Is("(") Then
                Dim h As Integer = NextSig(l, n)
                If h >= 0 AndAlso Hints.Contains(l(h).Text) Then
                    l.RemoveRange(i, MatchParen(l, n) - i + 1) : Continue While
                End If
            End If
            If isCreate AndAlso t.Is("(") AndAlso n >= 0 AndAlso l(n).Is("MAX") Then
                l.RemoveRange(i, MatchParen(l, i) - i + 1) : Continue While
            End If
            If t.Is("(") AndAlso n >= 0 AndAlso Hints.Contains(l(n).Text) Then
                l.RemoveRange(i, MatchParen(l, i) - i + 1) : Continue While
            End If
            If (t.Is("dbo") OrElse t.Text.Equals("[dbo]", StringComparison.OrdinalIgnoreCase)) AndAlso n = i + 1 AndAlso l(n).Is(".") Then
                l.RemoveRange(i, 2)
                If i >= 2 AndAlso l(i - 1).Is(".") AndAlso (l(i - 2).Kind = TK.Ident OrElse l(i - 2).Kind = TK.Bracket) Then l.RemoveRange(i - 2, 2) : i -= 2
                Continue While
            End If
            If t.Is("COLLATE") AndAlso n >= 0 AndAlso l(n).Text.ToUpperInvariant().Contains("_CI") Then
                l(n) = New Token(TK.Ident, "NOCASE")
            End If
            ' @@IDENTITY, SCOPE_IDENTITY() and IDENT_CURRENT('table') all become
            ' last_insert_rowid(), so the table named to IDENT_CURRENT is ignored, and trigger
            ' inserts are not told apart as they are in SQL Server.
            If t.Kind = TK.Var AndAlso t.Text = "@@IDENTITY" Then
                l(i) = New Token(TK.Ident, "last_insert_rowid()")
            ElseIf t.Is("SCOPE_IDENTITY") OrElse t.Is("IDENT_CURRENT") Then
                l.RemoveRange(i + 1, MatchParen(l, n) - i)
                l(i) = New Token(TK.Ident, "last_insert_rowid()")
            ElseIf t.Is("ISNULL") AndAlso n >= 0 AndAlso l(n).Is("(") Then
                t.Text = "IFNULL"
            ElseIf (t.Is("LEFT") OrElse t.Is("RIGHT")) AndAlso n = i + 1 AndAlso l(n).Is("(") Then
                t.Text = t.Text.ToUpperInvariant() & "_"
            ElseIf (t.Is("DATEADD") OrElse t.Is("DATEDIFF") OrElse t.Is("DATEPART") OrElse t.Is("DATENAME")) AndAlso n >= 0 AndAlso l(n).Is("(") Then
                Dim p As Integer = NextSig(l, n)
                If l(p).Kind = TK.Ident Then l(p) = New Token(TK.Str, "'" & l(p).Text & "'")
            ElseIf t.Is("CONVERT") AndAlso n >= 0 AndAlso l(n).Is("(") Then
                Dim p As Integer = NextSig(l, n)
                Dim e As Integer = p
                While e + 1 < l.Count AndAlso Not l(e + 1).Is(",") : e += 1 : End While
                Dim typ As String = String.Concat(l.GetRange(p, e - p + 1).Select(Function(x) x.Text)).Replace(" ", "")
                l.RemoveRange(p, e - p + 1)
                l.Insert(p, New Token(TK.Str, "'" & typ & "'"))
                t.Text = "CONVERT_"
            ElseIf t.Is("CAST") AndAlso n >= 0 AndAlso l(n).Is("(") Then
                Dim close As Integer = MatchParen(l, n)
                Dim depth As Integer = 0, asAt As Integer = -1
                For k As Integer = n To close
                    If l(k).Is("(") Then depth += 1
                    If l(k).Is(")") Then depth -= 1
                    If depth = 1 AndAlso l(k).Is("AS") Then asAt = k
                Next
                If asAt > 0 Then
                    Dim typ As String = String.Concat(l.GetRange(asAt + 1, close - asAt - 1).Select(Function(x) x.Text)).Replace(" ", "")
                    l.RemoveRange(asAt, close - asAt)
                    l.Insert(n + 1, New Token(TK.Str, "'" & typ & "'"))
                    l.Insert(n + 2, New Token(TK.Op, ","))
                    t.Text = "CONVERT_"
                End If
            ElseIf t.Kind = TK.Str AndAlso RegularExpressions.Regex.IsMatch(t.Text, "^'\d+'$") AndAlso ComparedWithComputedValue(l, i) Then
                l(i) = New Token(TK.Num, t.Text.Trim("'"c) & " ")
            ElseIf isCreate AndAlso t.Kind = TK.Ident AndAlso TextTypes.Contains(t.Text) Then
                Dim e As Integer = i
                If n >= 0 AndAlso l(n).Is("(") Then e = MatchParen(l, n)
                l.Insert(e + 1, New Token(TK.Ident, " COLLATE NOCASE"))
            ElseIf isCreate AndAlso t.Is("IDENTITY") Then
                Dim close As Integer = If(n >= 0 AndAlso l(n).Is("("), MatchParen(l, n), i)
                l.RemoveRange(i, close - i + 1)
                Dim typ As Integer = PrevSig(l, i)
                l(typ) = New Token(TK.Ident, "INTEGER")
                Dim pk As Integer = NextSig(l, i - 1)
                While pk >= 0 AndAlso Not l(pk).Is("KEY") AndAlso Not l(pk).Is(",") AndAlso Not l(pk).Is(")") : pk = NextSig(l, pk) : End While
                If pk >= 0 AndAlso l(pk).Is("KEY") Then
                    l.Insert(pk + 1, New Token(TK.Ident, " AUTOINCREMENT"))
                Else
                    l.Insert(i, New Token(TK.Ident, " PRIMARY KEY AUTOINCREMENT "))
                End If
            End If
            i += 1
        End While

        ApplyTop(l)
        ApplyQualifiedNames(l)
        ApplyConcat(l)
        Return String.Concat(l.Select(Function(x) x.Text)).Trim()
    End Function

    ''' <summary>
    ''' A digit string compared with a computed value (after ")"), which SQL Server compares as a
    ''' number: YEAR(d)*10000+MONTH(d)*100+DAY(d) BETWEEN '20250301' AND '20250331'.
    ''' </summary>
    Private Function ComparedWithComputedValue(l As List(Of Token), i As Integer) As Boolean
        Dim p As Integer = PrevSig(l, i)
        If p >= 0 AndAlso l(p).Is("AND") Then
            p = PrevSig(l, PrevSig(l, p))
            If p < 0 OrElse Not l(p).Is("BETWEEN") Then Return False
        End If
        If p < 0 OrElse Not (l(p).Is("BETWEEN") OrElse {"=", "<", ">", "<=", ">=", "<>"}.Contains(l(p).Text)) Then Return False
        Dim o As Integer = PrevSig(l, p)
        Return o >= 0 AndAlso l(o).Is(")")
    End Function

    ''' <summary>
    ''' A select item "table.column" gets "AS column", so that ORDER BY column names the result
    ''' column as in SQL Server (SQLite would find the column ambiguous among the joined tables).
    ''' </summary>
    Private Sub ApplyQualifiedNames(l As List(Of Token))
        For i As Integer = 0 To l.Count - 1
            If Not l(i).Is("SELECT") Then Continue For
            Dim items As New List(Of Integer)
            Dim depth As Integer = 0
            Dim k As Integer = NextSig(l, i)
            If k >= 0 AndAlso (l(k).Is("DISTINCT") OrElse l(k).Is("ALL")) Then k = NextSig(l, k)
            Dim start As Integer = k
            While k >= 0
                If l(k).Is("(") Then depth += 1
                If l(k).Is(")") Then depth -= 1
                If depth < 0 Then Exit While
                If depth = 0 AndAlso (l(k).Is(",") OrElse l(k).Is("FROM")) Then
                    Dim a As Integer = start, b As Integer = NextSig(l, a), c As Integer = NextSig(l, b)
                    If c >= 0 AndAlso NextSig(l, c) = k AndAlso l(b).Is(".") AndAlso
                        (l(a).Kind = TK.Ident OrElse l(a).Kind = TK.Bracket) AndAlso (l(c).Kind = TK.Ident OrElse l(c).Kind = TK.Bracket) Then items.Add(c)
                    If l(k).Is("FROM") Then Exit While
                    start = NextSig(l, k)
                End If
                k = NextSig(l, k)
            End While
            For n As Integer = items.Count - 1 To 0 Step -1
                l.Insert(items(n) + 1, New Token(TK.Ident, " AS " & l(items(n)).Text.Trim("["c, "]"c)))
            Next
        Next
    End Sub

    ''' <summary>SELECT TOP n ... becomes SELECT ... LIMIT n at the end of the same level.</summary>
    Private Sub ApplyTop(l As List(Of Token))
        Dim pending As New Dictionary(Of Integer, String)
        Dim depth As Integer = 0
        Dim i As Integer = 0
        While i < l.Count
            Dim t As Token = l(i)
            If t.Is("(") Then depth += 1
            If t.Is(")") Then
                If pending.ContainsKey(depth) Then
                    l.Insert(i, New Token(TK.Ident, " LIMIT " & pending(depth) & " "))
                    pending.Remove(depth)
                    i += 1
                End If
                depth -= 1
            End If
            If t.Is("TOP") Then
                Dim p As Integer = PrevSig(l, i)
                If p >= 0 AndAlso (l(p).Is("SELECT") OrElse l(p).Is("DISTINCT") OrElse l(p).Is("ALL")) Then
                    Dim n As Integer = NextSig(l, i)
                    Dim e As Integer = n
                    Dim count As String
                    If l(n).Is("(") Then
                        e = MatchParen(l, n)
                        count = String.Concat(l.GetRange(n + 1, e - n - 1).Select(Function(x) x.Text))
                    Else
                        count = l(n).Text
                    End If
                    Dim pc As Integer = NextSig(l, e)
                    ' TOP n PERCENT is removed and no LIMIT is set, so every row comes back rather
                    ' than that share of them.
                    If pc >= 0 AndAlso l(pc).Is("PERCENT") Then
                        e = pc : count = ""
                    End If
                    l.RemoveRange(i, e - i + 1)
                    If count <> "" Then pending(depth) = count
                    Continue While
                End If
            End If
            i += 1
        End While
        If pending.ContainsKey(0) Then l.Add(New Token(TK.Ident, " LIMIT " & pending(0)))
    End Sub

    Private Function IsStringOperand(l As List(Of Token), k As Integer, before As Boolean) As Boolean
        If k < 0 Then Return False
        Dim t As Token = l(k)
        If t.Kind = TK.Str Then Return True
        If t.Is(")") AndAlso before Then
            Dim o As Integer = OpenOf(l, k)
            Dim f As Integer = PrevSig(l, o)
            If f >= 0 AndAlso StringFunctions.Contains(l(f).Text) Then Return True
            If f >= 0 AndAlso (l(f).Is("IFNULL") OrElse l(f).Is("COALESCE")) Then
                Return l.GetRange(o, k - o).Any(Function(x) x.Kind = TK.Str)
            End If
            Return False
        End If
        If Not before AndAlso t.Kind = TK.Ident AndAlso StringFunctions.Contains(t.Text) Then Return True
        If Not before AndAlso t.Kind = TK.Ident AndAlso (t.Is("IFNULL") OrElse t.Is("COALESCE")) Then
            Dim o As Integer = NextSig(l, k)
            If o >= 0 AndAlso l(o).Is("(") Then Return l.GetRange(o, MatchParen(l, o) - o).Any(Function(x) x.Kind = TK.Str)
        End If
        If t.Kind = TK.Ident OrElse t.Kind = TK.Bracket Then
            ' the column of a.b is the last part
            Dim name As String = t.Text.Trim("["c, "]"c)
            If before Then
                Return TextColumns.Contains(name)
            Else
                Dim d As Integer = NextSig(l, k)
                If d >= 0 AndAlso l(d).Is(".") Then
                    Dim c As Integer = NextSig(l, d)
                    Return c >= 0 AndAlso TextColumns.Contains(l(c).Text.Trim("["c, "]"c))
                End If
                Return TextColumns.Contains(name)
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Turns + into || along a chain of + where one operand is a string, unless * or / take part
    ''' in it (SUBSTRING(d, 1, 4) * 372 + SUBSTRING(d, 6, 2) is arithmetic in SQL Server).
    ''' </summary>
    Private Sub ApplyConcat(l As List(Of Token))
        Dim chains As New List(Of List(Of Integer))
        Dim open As New Dictionary(Of Integer, List(Of Integer))
        Dim arithmetic As New HashSet(Of Integer)
        Dim numeric As New HashSet(Of List(Of Integer))
        Dim depth As Integer = 0
        For i As Integer = 0 To l.Count - 1
            Dim t As Token = l(i)
            If t.Is("(") Then depth += 1 : Continue For
            If t.Is(")") Then
                open.Remove(depth) : arithmetic.Remove(depth) : depth -= 1 : Continue For
            End If
            If t.Is("+") Then
                If Not open.ContainsKey(depth) Then
                    open(depth) = New List(Of Integer)
                    chains.Add(open(depth))
                End If
                open(depth).Add(i)
                If arithmetic.Contains(depth) Then numeric.Add(open(depth))
            ElseIf t.Is("*") OrElse t.Is("/") Then
                arithmetic.Add(depth)
                If open.ContainsKey(depth) Then numeric.Add(open(depth))
            ElseIf (t.Kind = TK.Ident OrElse t.Kind = TK.Op) AndAlso ChainBreakers.Contains(t.Text) Then
                open.Remove(depth) : arithmetic.Remove(depth)
            End If
        Next
        For Each chain As List(Of Integer) In chains
            ' + becomes || only when an operand looks like text by token kind, function name or
            ' column name. SQL Server decides from the actual types, so @a + @b with two text
            ' variables stays numeric addition here.
            If Not numeric.Contains(chain) AndAlso chain.Any(Function(p) IsStringOperand(l, PrevSig(l, p), True) OrElse IsStringOperand(l, NextSig(l, p), False)) Then
                For Each p As Integer In chain
                    l(p) = New Token(TK.Op, "||")
                Next
            End If
        Next
    End Sub

End Module
