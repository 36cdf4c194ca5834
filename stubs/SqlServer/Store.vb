' Part of the SQL Server stand-in (stubs/SqlServer): the SQLite database behind it. Builds the file
' from db/*.sql (T-SQL) on first start, runs translated statements and types their result columns as
' SQL Server would (from the declared column types). Dates are kept as 'yyyy-MM-dd HH:mm:ss.fff' text
' and Guids as upper-case text (normalised by triggers); date and text columns carry collations
' (SQLDATE, NOCASE) so comparisons work as on SQL Server. The file needs this program's SQLDATE
' collation and sqldate() function, so open it through the stand-in.
Imports System.Globalization

Public Class Column
    Public Name As String
    ''' <summary>int tinyint smallint bigint bit float decimal guid datetime nvarchar ntext</summary>
    Public Kind As String
    ''' <summary>nvarchar: characters (-1 = max); decimal: scale.</summary>
    Public Size As Integer
End Class

''' <summary>What one statement gave: rows (Columns not Nothing) or a row count.</summary>
Public Class Result
    Public Columns As List(Of Column)
    Public Rows As New List(Of Object())
    Public Count As Long
    Public HasCount As Boolean
    Public Cmd As Integer
End Class

''' <summary>A failure as SQL Server reports it.</summary>
Public Class SqlFailure
    Inherits Exception
    Public Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Public Module Dates
    Private ReadOnly Iso As String() = {"yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyyMMdd"}
    Public Function TryParse(s As String, ByRef d As DateTime) As Boolean
        If s Is Nothing Then Return False
        s = s.Trim()
        Return DateTime.TryParseExact(s, Iso, CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse
            DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) OrElse
            DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d)
    End Function
    Public Function Format(d As DateTime) As String
        ' Dates keep exact milliseconds, while SQL Server's datetime rounds to steps of .000, .003
        ' and .007 seconds, so values can differ from SQL Server's by a few milliseconds.
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function
End Module

''' <summary>Orders datetime columns by date, whatever text form a value came in.</summary>
<SqliteFunction(Name:="SQLDATE", FuncType:=FunctionType.Collation)>
Public Class SqlDateCollation
    Inherits SqliteFunction
    Public Overrides Function Compare(a As String, b As String) As Integer
        Dim x, y As DateTime
        If a.Length = 23 AndAlso b.Length = 23 AndAlso a(10) = b(10) Then Return String.CompareOrdinal(a, b)
        If Dates.TryParse(a, x) AndAlso Dates.TryParse(b, y) Then Return x.CompareTo(y)
        Return String.CompareOrdinal(a, b)
    End Function
End Class

''' <summary>sqldate(x): a date text in the stored form; anything else unchanged.</summary>
<SqliteFunction(Name:="sqldate", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class SqlDateFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args As Object()) As Object
        Dim d As DateTime
        If TypeOf args(0) Is String AndAlso Dates.TryParse(CStr(args(0)), d) Then Return Dates.Format(d)
        Return args(0)
    End Function
End Class

Public Class Store
    Public ReadOnly Lock As New Object
    Private ReadOnly conn As SqliteConnection
    Private ReadOnly columnTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(file As String, dbFolder As String)
        SqliteFunction.RegisterFunction(GetType(SqlDateCollation))
        SqliteFunction.RegisterFunction(GetType(SqlDateFunction))
        Dim fresh = Not IO.File.Exists(file)
        conn = New SqliteConnection("Data Source=" & file & ";Version=3")
        conn.Open()
        ' With synchronous off, SQLite does not wait for writes to reach the disk, so a committed
        ' change can be lost or the file damaged on a system crash, unlike a committed change in
        ' SQL Server.
        Exec("PRAGMA synchronous = OFF")
        Dim scripts As String() = {}
        If fresh AndAlso dbFolder IsNot Nothing AndAlso Directory.Exists(dbFolder) Then
            scripts = Directory.GetFiles(dbFolder, "*.sql")
            Array.Sort(scripts, StringComparer.Ordinal)
        End If
        Try
            If fresh Then Exec("BEGIN")
            For Each f In scripts
                For Each batch In Batches(IO.File.ReadAllText(f))
                    RunBatch(batch, Nothing, Sub(r)
                                             End Sub)
                Next
            Next
            If fresh Then Exec("COMMIT")
        Catch
            conn.Close()
            If fresh Then IO.File.Delete(file)
            Throw
        End Try
        LoadColumnTypes()
    End Sub

    ''' <summary>A script's batches, split at lines that read GO.</summary>
    Public Shared Function Batches(text As String) As List(Of String)
        Dim r As New List(Of String), sb As New StringBuilder
        For Each line In text.Split(ChrW(10))
            If line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                r.Add(sb.ToString()) : sb.Clear()
            Else
                sb.Append(line).Append(ChrW(10))
            End If
        Next
        r.Add(sb.ToString())
        Return r
    End Function

    Private Sub Exec(sql As String)
        Using cmd As New SqliteCommand(sql, conn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Runs every statement of a batch, handing each result on; a failure stops the batch.</summary>
    Public Sub RunBatch(text As String, params As IDictionary(Of String, Object), emit As Action(Of Result))
        For Each stmt In Split(Tokenize(text))
            Run(stmt, params, emit)
        Next
    End Sub

    Private Sub Run(stmt As List(Of Tok), params As IDictionary(Of String, Object), emit As Action(Of Result))
        Dim first = stmt(0).Text.ToUpperInvariant()
        Select Case first
            ' Each of these statements is dropped without being run: BEGIN TRANSACTION, COMMIT and
            ' ROLLBACK start, keep or undo nothing, SET and USE change nothing, and PRINT sends no
            ' message, where SQL Server carries each of them out.
            Case "SET", "BEGIN", "END", "PRINT", "USE", "COMMIT", "ROLLBACK", "GO"
                Return
        End Select
        Dim truncated As String = Nothing
        Dim sql = Translate(stmt, truncated)
        Dim r As New Result
        Try
            Using cmd As New SqliteCommand(sql, conn)
                For Each k In stmt
                    If k.Kind = "p"c AndAlso params IsNot Nothing AndAlso params.ContainsKey(k.Text) AndAlso Not cmd.Parameters.Contains(k.Text) Then
                        cmd.Parameters.AddWithValue(k.Text, ToSqlite(params(k.Text)))
                    End If
                Next
                If first = "SELECT" OrElse first = "WITH" OrElse first = "PRAGMA" Then
                    r.Cmd = &HC1
                    r.HasCount = True
                    Using rd = cmd.ExecuteReader()
                        r.Columns = New List(Of Column)
                        Dim decl(rd.FieldCount - 1) As String
                        For c = 0 To rd.FieldCount - 1
                            r.Columns.Add(New Column With {.Name = rd.GetName(c)})
                            decl(c) = rd.GetDataTypeName(c)
                        Next
                        While rd.Read()
                            Dim row(rd.FieldCount - 1) As Object
                            For c = 0 To rd.FieldCount - 1
                                row(c) = rd.GetValue(c)
                            Next
                            r.Rows.Add(row)
                        End While
                        For c = 0 To r.Columns.Count - 1
                            SetType(r.Columns(c), decl(c), r.Rows, c)
                        Next
                    End Using
                    r.Count = r.Rows.Count
                Else
                    r.Count = cmd.ExecuteNonQuery()
                    Select Case first
                        Case "INSERT" : r.Cmd = &HC3 : r.HasCount = True
                        Case "DELETE", "TRUNCATE" : r.Cmd = &HC4 : r.HasCount = True
                        Case "UPDATE" : r.Cmd = &HC5 : r.HasCount = True
                    End Select
                    If truncated IsNot Nothing Then
                        Try
                            Exec("DELETE FROM sqlite_sequence WHERE name = '" & truncated.Replace("'", "''") & "'")
                        Catch ex As SqliteException
                        End Try
                    End If
                    If (first = "CREATE" AndAlso stmt(1).Is("TABLE")) Then AddTriggers(stmt(If(stmt(3).Text = ".", 4, 2)).Name)
                    If first = "CREATE" OrElse first = "ALTER" OrElse first = "DROP" Then LoadColumnTypes()
                End If
            End Using
        Catch ex As SqliteException
            Throw Failure(ex.Message)
        Catch ex As FormatException
            Throw New SqlFailure(241, "Conversion failed when converting a value read from the database: " & ex.Message)
        End Try
        emit(r)
    End Sub

    ''' <summary>SQLite's message as SQL Server's error number and text.</summary>
    Private Shared Function Failure(message As String) As SqlFailure
        Dim m = message.Replace(vbCr, "").Split(ChrW(10)).Last().Trim()
        Dim arg = Function(prefix As String) m.Substring(m.IndexOf(prefix) + prefix.Length).Trim()
        If m.Contains("no such table:") Then Return New SqlFailure(208, "Invalid object name '" & arg("no such table:") & "'.")
        If m.Contains("no such column:") Then Return New SqlFailure(207, "Invalid column name '" & arg("no such column:") & "'.")
        If m.Contains("UNIQUE constraint failed:") Then Return New SqlFailure(2627, "Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key (" & arg("UNIQUE constraint failed:") & ").")
        If m.Contains("NOT NULL constraint failed:") Then Return New SqlFailure(515, "Cannot insert the value NULL into column '" & arg("NOT NULL constraint failed:") & "'; column does not allow nulls.")
        If m.StartsWith("Conversion failed") Then Return New SqlFailure(If(m.Contains("uniqueidentifier"), 8169, 241), m)
        If m.Contains("Insufficient parameters") Then Return New SqlFailure(137, "Must declare the scalar variable: " & m)
        If m.Contains("syntax error") Then Return New SqlFailure(102, "Incorrect syntax: " & m)
        ' A SQLite message not matched above goes out under number 50000, the number SQL Server
        ' gives user-raised messages, rather than under SQL Server's own number for that error.
        Return New SqlFailure(50000, m)
    End Function

    ''' <summary>A parameter value as SQLite should compare it.</summary>
    Private Shared Function ToSqlite(v As Object) As Object
        If TypeOf v Is Guid Then Return CType(v, Guid).ToString("D").ToUpperInvariant()
        If TypeOf v Is DateTime Then Return Dates.Format(CDate(v))
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        ' Decimal parameters become Double, so values with more digits than a Double holds are
        ' rounded, where SQL Server keeps decimals exact.
        If TypeOf v Is Decimal Then Return CDbl(v)
        Return v
    End Function

    ''' <summary>Triggers that keep a table's dates and Guids in their stored form.</summary>
    Private Sub AddTriggers(table As String)
        Dim sets As New List(Of String), dates As New List(Of String), guids As New List(Of String)
        Using cmd As New SqliteCommand("PRAGMA table_info([" & table & "])", conn), rd = cmd.ExecuteReader()
            While rd.Read()
                Dim col = "[" & rd.GetString(1) & "]", typ = rd.GetString(2).ToLowerInvariant()
                If typ.StartsWith("date") OrElse typ = "smalldatetime" Then sets.Add(col & " = sqldate(" & col & ")") : dates.Add(col)
                If typ = "uniqueidentifier" Then sets.Add(col & " = upper(" & col & ")") : guids.Add(col)
            End While
        End Using
        If sets.Count = 0 Then Return
        ' As SQL Server refuses text that is no date or Guid.
        Dim check = Function(cols As List(Of String), bad As String, message As String) If(cols.Count = 0, "", " SELECT RAISE(ABORT, 'Conversion failed when converting " & message &
            " from character string.') FROM [" & table & "] WHERE rowid = NEW.rowid AND (" & String.Join(" OR ", cols.Select(Function(c) String.Format(bad, c))) & ");")
        For Each ev In {"INSERT", "UPDATE"}
            Exec("CREATE TRIGGER [" & table & "_" & ev & "] AFTER " & ev & " ON [" & table & "] BEGIN UPDATE [" & table & "] SET " & String.Join(", ", sets) & " WHERE rowid = NEW.rowid;" &
                 check(dates, "length({0}) <> 23", "date and/or time") & check(guids, "length({0}) <> 36 OR {0} GLOB '*[^0-9A-F-]*'", "uniqueidentifier") & " END")
        Next
    End Sub

    Private Sub LoadColumnTypes()
        columnTypes.Clear()
        Dim tables As New List(Of String)
        Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table'", conn), rd = cmd.ExecuteReader()
            While rd.Read() : tables.Add(rd.GetString(0)) : End While
        End Using
        For Each t In tables
            Using cmd As New SqliteCommand("PRAGMA table_info([" & t & "])", conn), rd = cmd.ExecuteReader()
                While rd.Read() : columnTypes(rd.GetString(1)) = rd.GetString(2) : End While
            End Using
        Next
    End Sub

    ''' <summary>The SQL Server type of a result column: its declared type, or for an expression the
    ''' type SQL Server gives it (MAX/MIN of a column: that column's; COUNT: int).</summary>
    Private Sub SetType(c As Column, decl As String, rows As List(Of Object()), i As Integer)
        If String.IsNullOrEmpty(decl) Then
            Dim name = c.Name
            If Not Text.RegularExpressions.Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_]*$") Then c.Name = ""
            Dim m = Text.RegularExpressions.Regex.Match(name, "^(max|min)\s*\(\s*(?:\w+\s*\.\s*)?\[?(\w+)\]?\s*\)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If m.Success AndAlso columnTypes.ContainsKey(m.Groups(2).Value) Then
                decl = columnTypes(m.Groups(2).Value)
            ElseIf name.StartsWith("row_number", StringComparison.OrdinalIgnoreCase) Then
                decl = "bigint"
            Else
                ' SQL Server types an expression column from the expression itself, but here the
                ' type is guessed from the returned values, so an empty result, or one made only
                ' of NULLs, reports int.
                decl = "int"
                For Each row In rows
                    Dim v = row(i)
                    If TypeOf v Is String Then decl = "nvarchar" : Exit For
                    If TypeOf v Is Double Then decl = "float"
                    If TypeOf v Is Long AndAlso decl = "int" AndAlso (CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue) Then decl = "bigint"
                Next
            End If
        End If
        Dim d = decl.ToLowerInvariant().Trim(), nums As String() = {}
        If d.Contains("(") Then
            nums = d.Substring(d.IndexOf("("c) + 1).TrimEnd(")"c).Split(","c)
            d = d.Substring(0, d.IndexOf("("c)).Trim()
        End If
        c.Size = -1
        Select Case d
            Case "int", "integer", "mediumint" : c.Kind = "int"
            Case "tinyint", "smallint", "bigint", "bit", "float", "ntext" : c.Kind = d
            Case "real", "double" : c.Kind = "float"
            Case "text" : c.Kind = "ntext"
            Case "uniqueidentifier" : c.Kind = "guid"
            Case "datetime", "smalldatetime", "date", "datetime2" : c.Kind = "datetime"
            Case "decimal", "numeric", "money", "smallmoney"
                c.Kind = "decimal"
                c.Size = If(d.EndsWith("money"), 4, If(nums.Length > 1, CInt(Val(nums(1))), 0))
            Case Else
                c.Kind = "nvarchar"
                If nums.Length > 0 AndAlso Val(nums(0)) > 0 AndAlso Val(nums(0)) <= 4000 Then c.Size = CInt(Val(nums(0)))
                ' SQLite does not enforce a declared length, so longer values can be present where
                ' SQL Server would have refused them, and the column is then reported as max.
                If rows.Exists(Function(r) TypeOf r(i) Is String AndAlso CStr(r(i)).Length > c.Size) Then c.Size = -1
        End Select
    End Sub
End Class
