' Part of the SQL Server stand-in (stubs/SqlServer): splits a T-SQL batch into statements and turns
' the T-SQL this project sends into SQLite's dialect (TOP n, dbo., N'', LIKE [_], DELETE without FROM,
' TRUNCATE TABLE, GETDATE(), NEWID(), CREATE TABLE types).

''' <summary>One token: w word, q string literal, b [name], n number, p @param, s symbol.</summary>
Public Class Tok
    Public Kind As Char
    Public Text As String
    Public Sub New(kind As Char, text As String)
        Me.Kind = kind
        Me.Text = text
    End Sub
    Public Function [Is](word As String) As Boolean
        Return (Kind = "w"c OrElse Kind = "b"c) AndAlso String.Equals(Name, word, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>The name without brackets, or the text.</summary>
    Public ReadOnly Property Name As String
        Get
            If Kind = "b"c Then Return Text.Substring(1, Text.Length - 2).Replace("]]", "]")
            Return Text
        End Get
    End Property
    ''' <summary>The value of a string literal.</summary>
    Public ReadOnly Property Value As String
        Get
            Return Text.Substring(1, Text.Length - 2).Replace("''", "'")
        End Get
    End Property
End Class

Public Module TSql
    Public Const NowExpr As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
    Public Const GuidExpr As String = "upper(hex(randomblob(4))||'-'||hex(randomblob(2))||'-4'||substr(hex(randomblob(2)),2)||'-'||hex(randomblob(2))||'-'||hex(randomblob(6)))"

    ''' <summary>The significant tokens of a text (spaces and comments dropped).</summary>
    Public Function Tokenize(sql As String) As List(Of Tok)
        Dim r As New List(Of Tok), i = 0, n = sql.Length
        While i < n
            Dim c = sql(i), j = i + 1
            If Char.IsWhiteSpace(c) Then
            ElseIf c = "-"c AndAlso j < n AndAlso sql(j) = "-"c Then
                While j < n AndAlso sql(j) <> vbLf : j += 1 : End While
            ElseIf c = "/"c AndAlso j < n AndAlso sql(j) = "*"c Then
                j = sql.IndexOf("*/", j + 1)
                j = If(j < 0, n, j + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso j < n AndAlso sql(j) = "'"c) Then
                Dim q = If(c = "'"c, i, j)
                j = q + 1
                Do
                    While j < n AndAlso sql(j) <> "'"c : j += 1 : End While
                    If j + 1 < n AndAlso sql(j + 1) = "'"c Then j += 2 Else Exit Do
                Loop
                j = Math.Min(j + 1, n)
                r.Add(New Tok("q"c, sql.Substring(q, j - q)))
            ElseIf c = "["c Then
                Do
                    While j < n AndAlso sql(j) <> "]"c : j += 1 : End While
                    If j + 1 < n AndAlso sql(j + 1) = "]"c Then j += 2 Else Exit Do
                Loop
                j = Math.Min(j + 1, n)
                r.Add(New Tok("b"c, sql.Substring(i, j - i)))
            ElseIf c = """"c Then
                While j < n AndAlso sql(j) <> """"c : j += 1 : End While
                r.Add(New Tok("b"c, "[" & sql.Substring(i + 1, Math.Max(0, j - i - 1)) & "]"))
                j = Math.Min(j + 1, n)
            ElseIf c = "@"c OrElse Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse "_@#$".IndexOf(sql(j)) >= 0) : j += 1 : End While
                r.Add(New Tok(If(c = "@"c, "p"c, "w"c), sql.Substring(i, j - i)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(sql(j))) Then
                While j < n AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c) : j += 1 : End While
                r.Add(New Tok("n"c, sql.Substring(i, j - i)))
            Else
                If j < n AndAlso "<>=!".IndexOf(c) >= 0 AndAlso "<>=".IndexOf(sql(j)) >= 0 Then j += 1
                r.Add(New Tok("s"c, sql.Substring(i, j - i)))
            End If
            i = j
        End While
        Return r
    End Function

    ''' <summary>Splits a batch into statements: at ";" and where a statement keyword starts a new one.</summary>
    Public Function Split(toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim all As New List(Of List(Of Tok)), cur As New List(Of Tok)
        Dim depth = 0, sawValues = False
        For Each t In toks
            If depth = 0 AndAlso cur.Count > 0 AndAlso (t.Text = ";" OrElse StartsStatement(t, cur, sawValues)) Then
                all.Add(cur)
                cur = New List(Of Tok)
                depth = 0
                sawValues = False
            End If
            If t.Text = ";" AndAlso depth = 0 AndAlso cur.Count = 0 Then Continue For
            If t.Text = "(" Then depth += 1
            If t.Text = ")" Then depth -= 1
            If t.Is("VALUES") Then sawValues = True
            cur.Add(t)
        Next
        If cur.Count > 0 Then all.Add(cur)
        Return all
    End Function

    Private Function StartsStatement(t As Tok, cur As List(Of Tok), sawValues As Boolean) As Boolean
        If t.Kind <> "w"c Then Return False
        Dim prev = cur(cur.Count - 1), first = cur(0)
        If prev.Is("ON") Then Return False
        Select Case t.Text.ToUpperInvariant()
            Case "SELECT"
                If first.Is("WITH") OrElse (first.Is("INSERT") AndAlso Not sawValues) Then Return False
                Return Not (prev.Is("UNION") OrElse prev.Is("ALL") OrElse prev.Is("EXCEPT") OrElse prev.Is("INTERSECT") OrElse prev.Text = "(")
            Case "SET"
                Return Not first.Is("UPDATE")
            Case "END"
                Return cur.FindAll(Function(x) x.Is("CASE")).Count <= cur.FindAll(Function(x) x.Is("END")).Count
            Case "INSERT", "UPDATE", "DELETE", "TRUNCATE", "DECLARE", "PRINT", "IF", "BEGIN", "COMMIT", "ROLLBACK", "DROP", "CREATE", "ALTER", "USE"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>Translates one statement to SQLite. truncated names the table of a TRUNCATE TABLE.</summary>
    Public Function Translate(src As List(Of Tok), Optional ByRef truncated As String = Nothing) As String
        Dim t = src
        If t.Count > 2 AndAlso t(0).Is("CREATE") AndAlso t(1).Is("TABLE") Then t = CreateTable(t)
        Dim o As New List(Of String), limits As New Stack(Of KeyValuePair(Of Integer, String))
        Dim depth = 0, i = 0, n = t.Count
        Dim at = Function(k As Integer) As Tok
                     Return If(k < n, t(k), New Tok("s"c, ""))
                 End Function
        Dim closeLimits = Sub(d As Integer)
                              While limits.Count > 0 AndAlso limits.Peek().Key >= d
                                  o.Add("LIMIT " & limits.Pop().Value)
                              End While
                          End Sub
        If at(0).Is("TRUNCATE") AndAlso at(1).Is("TABLE") Then
            o.Add("DELETE FROM")
            i = 2
            If at(i + 1).Text = "." Then i += 2
            truncated = at(i).Name
        ElseIf at(0).Is("DELETE") AndAlso Not at(1).Is("FROM") Then
            o.Add("DELETE FROM")
            i = 1
        End If
        While i < n
            Dim k = t(i)
            If (k.Is("dbo") AndAlso at(i + 1).Text = ".") Then
                i += 2
            ElseIf k.Is("SELECT") Then
                o.Add(k.Text)
                i += 1
                If at(i).Is("TOP") Then
                    ' Only the single token after TOP becomes the LIMIT, so TOP (n), TOP n PERCENT
                    ' and WITH TIES do not behave as they do on SQL Server.
                    limits.Push(New KeyValuePair(Of Integer, String)(depth, at(i + 1).Text))
                    i += 2
                End If
            ElseIf (k.Is("GETDATE") OrElse k.Is("NEWID")) AndAlso at(i + 1).Text = "(" AndAlso at(i + 2).Text = ")" Then
                o.Add(If(k.Is("GETDATE"), NowExpr, GuidExpr))
                i += 3
            ElseIf k.Is("CLUSTERED") OrElse k.Is("NONCLUSTERED") Then
                i += 1
            ElseIf k.Is("LIKE") AndAlso at(i + 1).Kind = "q"c Then
                o.Add("LIKE")
                o.Add(LikePattern(at(i + 1).Value))
                i += 2
            Else
                If k.Text = "(" Then depth += 1
                If k.Text = ")" Then
                    closeLimits(depth)
                    depth -= 1
                End If
                o.Add(k.Text)
                i += 1
            End If
        End While
        closeLimits(0)
        Return String.Join(" ", o)
    End Function

    ''' <summary>SQL Server's LIKE pattern as SQLite's: [x] becomes an escaped x.</summary>
    Private Function LikePattern(p As String) As String
        Dim sb As New StringBuilder, esc = False, i = 0
        While i < p.Length
            ' Only a one-character bracket such as [_] or [%] is turned into an escape; SQLite's
            ' LIKE has no bracket classes, so ranges and sets such as [a-c] or [^x] match as
            ' literal text, unlike on SQL Server.
            If p(i) = "["c AndAlso i + 2 < p.Length AndAlso p(i + 2) = "]"c Then
                sb.Append("\"c).Append(p(i + 1))
                esc = True
                i += 3
            Else
                If p(i) = "\"c Then sb.Append("\"c) : esc = True
                sb.Append(p(i))
                i += 1
            End If
        End While
        Return "'" & sb.ToString().Replace("'", "''") & "'" & If(esc, " ESCAPE '\'", "")
    End Function

    ''' <summary>CREATE TABLE column types for SQLite: IDENTITY becomes INTEGER PRIMARY KEY AUTOINCREMENT,
    ''' (max) goes, and Guid, date and text columns compare as SQL Server does (collations).</summary>
    Private Function CreateTable(t As List(Of Tok)) As List(Of Tok)
        Dim r As New List(Of Tok), i = 0
        While i < t.Count AndAlso t(i).Text <> "("
            r.Add(t(i)) : i += 1
        End While
        r.Add(t(i)) : i += 1
        Dim part As New List(Of Tok), depth = 0
        While i < t.Count
            Dim k = t(i)
            If k.Text = "(" Then depth += 1
            If depth = 0 AndAlso (k.Text = "," OrElse k.Text = ")") Then
                r.AddRange(ColumnDef(part))
                r.Add(k)
                part = New List(Of Tok)
            Else
                part.Add(k)
            End If
            If k.Text = ")" Then depth -= 1
            i += 1
        End While
        r.AddRange(part)
        Return r
    End Function

    Private Function ColumnDef(p As List(Of Tok)) As List(Of Tok)
        If p.Count < 2 OrElse p(0).Is("CONSTRAINT") OrElse p(0).Is("PRIMARY") OrElse p(0).Is("UNIQUE") OrElse p(0).Is("FOREIGN") OrElse p(0).Is("CHECK") Then Return p
        Dim ident = p.Exists(Function(x) x.Is("IDENTITY"))
        Dim typ = p(1).Name.ToLowerInvariant(), i = 2
        ' The T-SQL type name stays as declared, but SQLite uses it only as an affinity, so a
        ' value of another type, such as text in an int column, is stored instead of failing as on
        ' SQL Server; only date and Guid columns get checks, from the triggers.
        Dim r As New List(Of Tok) From {p(0), New Tok("w"c, If(ident, "INTEGER", typ))}
        If i < p.Count AndAlso p(i).Text = "(" Then
            Dim close = p.FindIndex(i, Function(x) x.Text = ")")
            If Not ident AndAlso Not p(i + 1).Is("MAX") Then r.AddRange(p.GetRange(i, close - i + 1))
            i = close + 1
        End If
        Select Case typ
            Case "uniqueidentifier", "nvarchar", "varchar", "nchar", "char", "ntext", "text"
                ' SQLite's NOCASE folds only ASCII letters, so letters outside ASCII compare
                ' case-sensitively, unlike SQL Server's case-insensitive collations.
                r.Add(New Tok("w"c, "COLLATE NOCASE"))
            Case "datetime", "smalldatetime", "date", "datetime2"
                r.Add(New Tok("w"c, "COLLATE SQLDATE"))
        End Select
        While i < p.Count
            If p(i).Is("IDENTITY") Then
                i += 1
                If i < p.Count AndAlso p(i).Text = "(" Then i = p.FindIndex(i, Function(x) x.Text = ")") + 1
                Continue While
            End If
            r.Add(p(i))
            ' AUTOINCREMENT counts from 1 in steps of 1, so the seed and increment of
            ' IDENTITY(seed, increment) are dropped, and AUTOINCREMENT is added only when the
            ' column itself carries PRIMARY KEY.
            If ident AndAlso p(i).Is("KEY") Then r.Add(New Tok("w"c, "AUTOINCREMENT"))
            i += 1
        End While
        Return r
    End Function
End Module
