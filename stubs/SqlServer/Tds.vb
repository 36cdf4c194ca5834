' Part of the SQL Server stand-in (stubs/SqlServer): one client connection speaking the part of TDS 7.4
' that System.Data.SqlClient uses: PRELOGIN (no encryption), LOGIN7, SQL batches, RPC (sp_executesql
' only), attention, the reset flag of pooled connections; and the tokens it answers
' with (ENVCHANGE, LOGINACK, COLMETADATA, ROW, ERROR, RETURNSTATUS, DONE, DONEINPROC, DONEPROC).
Imports System.Net.Sockets

''' <summary>
''' Serves one client connection over TDS. Serve reads each message through ReadMessage, answers
''' PRELOGIN and LOGIN7, runs SQL batches and sp_executesql calls against the Store while holding
''' its lock, and sends every reply through Send in packets of the negotiated size. TdsWriter builds
''' each reply as a token stream. A failed login closes the connection. So does any request other
''' than PRELOGIN that arrives before a successful login.
''' </summary>
Public Class Session
    Public Const Database As String = "Zenvanex"
    Private ReadOnly client As TcpClient, s As NetworkStream, store As Store, user As String, password As String
    Private packetSize As Integer = 4096

    Public Sub New(client As TcpClient, store As Store, user As String, password As String)
        Me.client = client
        client.NoDelay = True
        Me.s = client.GetStream()
        Me.store = store
        Me.user = user
        Me.password = password
    End Sub

    Public Sub Serve()
        Dim loggedIn = False
        Try
            Do
                Dim type, status As Byte
                Dim data = ReadMessage(type, status)
                If data Is Nothing Then Exit Do
                Dim w As New TdsWriter
                Select Case type
                    Case &H12
                        Send(PreLogin())
                        Continue Do
                    Case &H10
                        loggedIn = Login(data, w)
                    Case &H1, &H3
                        If Not loggedIn Then Exit Do
                        ' This stub only acknowledges the reset flag with an ENVCHANGE and resets
                        ' nothing. SQL Server resets the session's state, such as temporary tables
                        ' and SET options, before it runs the request.
                        If (status And &H18) <> 0 Then w.ResetAck()
                        SyncLock store.Lock
                            If type = &H1 Then Batch(data, w) Else Rpc(data, w)
                        End SyncLock
                    Case &H6
                        ' Attention gets DONE with status 0x20 at once. SQL Server cancels the
                        ' running request first, but here each request has already finished before
                        ' the next message is read.
                        w.Done(&HFD, &H20, 0, 0)
                    Case Else
                        w.Error(50000, 16, "This stand-in of SQL Server does not support request type " & type & " (transactions, bulk load).")
                        w.Done(&HFD, 2, 0, 0)
                End Select
                Send(w.ToArray())
                If Not loggedIn Then Exit Do
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Finally
            client.Close()
        End Try
    End Sub

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream, h(7) As Byte, first = True
        Do
            If Not ReadFully(h) Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim body((CInt(h(2)) << 8 Or h(3)) - 9) As Byte
            If Not ReadFully(body) Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadFully(b As Byte()) As Boolean
        Dim got = 0
        While got < b.Length
            Dim n = s.Read(b, got, b.Length - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends a reply in packets of the agreed size (type 4, tabular result).</summary>
    Private Sub Send(payload As Byte())
        Dim max = packetSize - 8, pos = 0, id = 1
        Do
            Dim n = Math.Min(max, payload.Length - pos)
            Dim packet(n + 7) As Byte
            Array.Copy(New Byte() {4, CByte(If(pos + n >= payload.Length, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 51, CByte(id And &HFF), 0}, packet, 8)
            Array.Copy(payload, pos, packet, 8, n)
            s.Write(packet, 0, packet.Length)
            pos += n
            id += 1
        Loop While pos < payload.Length
    End Sub

    ''' <summary>VERSION 15.0.2000, ENCRYPTION not supported, INSTOPT, THREADID, MARS off.</summary>
    Private Function PreLogin() As Byte()
        Dim opts As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim w As New TdsWriter, data As New TdsWriter, off = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            w.B(i) : w.B(off >> 8) : w.B(off) : w.B(0) : w.B(opts(i).Length)
            data.Bytes(opts(i))
            off += opts(i).Length
        Next
        w.B(&HFF)
        w.Bytes(data.ToArray())
        Return w.ToArray()
    End Function

    Private Function Login(d As Byte(), w As TdsWriter) As Boolean
        Dim str = Function(off As Integer) Encoding.Unicode.GetString(d, U16(d, off), U16(d, off + 2) * 2)
        Dim size = BitConverter.ToInt32(d, 8)
        If size >= 512 AndAlso size <= 32767 Then packetSize = size
        Dim pw(U16(d, 46) * 2 - 1) As Byte
        For i = 0 To pw.Length - 1
            Dim x = d(U16(d, 44) + i) Xor &HA5
            pw(i) = CByte(((x << 4) Or (x >> 4)) And &HFF)
        Next
        Dim u = str(40), db = str(68)
        If Not (u.Equals(user, StringComparison.OrdinalIgnoreCase) AndAlso Encoding.Unicode.GetString(pw) = password) Then
            w.Error(18456, 14, "Login failed for user '" & u & "'.")
            w.Done(&HFD, 2, 0, 0)
            Return False
        End If
        If db <> "" AndAlso Not db.Equals(Database, StringComparison.OrdinalIgnoreCase) AndAlso Not db.Equals("master", StringComparison.OrdinalIgnoreCase) Then
            w.Error(4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
            w.Done(&HFD, 2, 0, 0)
            Return False
        End If
        w.EnvChange(1, If(db = "", Database, db), "master")
        w.EnvCollation()
        w.EnvChange(4, packetSize.ToString(), "4096")
        w.LoginAck()
        w.Done(&HFD, 0, 0, 0)
        Return True
    End Function

    Private Sub Batch(d As Byte(), w As TdsWriter)
        Dim skip = If(d.Length >= 4, BitConverter.ToInt32(d, 0), 0)
        If skip < 4 OrElse skip > d.Length Then skip = 0
        Dim text = Encoding.Unicode.GetString(d, skip, d.Length - skip)
        Execute(w, Sub(emit) store.RunBatch(text, Nothing, emit), False)
        w.EndBatch()
    End Sub

    Private Sub Rpc(d As Byte(), w As TdsWriter)
        Dim pos = BitConverter.ToInt32(d, 0)
        While pos < d.Length
            Dim name As String, nl = U16(d, pos)
            pos += 2
            If nl = &HFFFF Then
                Dim id = U16(d, pos)
                name = If(id = 10, "sp_executesql", "#" & id)
                pos += 2
            Else
                name = Encoding.Unicode.GetString(d, pos, nl * 2)
                pos += nl * 2
            End If
            pos += 2
            Dim ps As New List(Of KeyValuePair(Of String, Object))
            While pos < d.Length AndAlso d(pos) < &H80
                Dim pn = Encoding.Unicode.GetString(d, pos + 1, d(pos) * 2)
                pos += 2 + d(pos) * 2
                ps.Add(New KeyValuePair(Of String, Object)(pn, ReadValue(d, pos)))
            End While
            pos += 1
            Dim args As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                For Each p In ps.Skip(2) : args(p.Key) = p.Value : Next
                Dim text = CStr(ps(0).Value)
                Execute(w, Sub(emit) store.RunBatch(text, args, emit), True)
            Else
                ' Here every procedure other than sp_executesql fails with error 2812, whether it
                ' is given by name or by ID. SQL Server runs its other system procedures, such as
                ' sp_prepare.
                Execute(w, Sub(emit) Throw New SqlFailure(2812, "Could not find stored procedure '" & name & "'."), True)
            End If
        End While
    End Sub

    ''' <summary>Runs statements, writing each result; a failure becomes an ERROR token.</summary>
    Private Sub Execute(w As TdsWriter, run As Action(Of Action(Of Result)), inProc As Boolean)
        Dim tok As Byte = If(inProc, &HFF, &HFD), failed = False
        Try
            run(Sub(r)
                    Dim part As New TdsWriter
                    Try
                        part.Result(r, tok)
                    Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                        Throw New SqlFailure(245, "Conversion failed: " & ex.Message)
                    End Try
                    w.Append(part)
                End Sub)
        Catch ex As SqlFailure
            w.Error(ex.Number, 16, ex.Message)
            failed = True
        Catch ex As Exception When Not TypeOf ex Is IOException
            w.Error(50000, 16, ex.Message)
            failed = True
        End Try
        If failed Then w.Done(tok, 2, 0, 0)
        If inProc Then
            w.ReturnStatus(If(failed, -6, 0))
            w.Done(&HFE, If(failed, 2, 0), 0, 0)
        End If
    End Sub

    Private Shared Function U16(d As Byte(), i As Integer) As Integer
        Return d(i) Or (CInt(d(i + 1)) << 8)
    End Function

    ''' <summary>One RPC parameter value (TYPE_INFO then the value) as a .NET value.</summary>
    Private Shared Function ReadValue(d As Byte(), ByRef pos As Integer) As Object
        Dim t = d(pos)
        pos += 1
        Dim fixedLen = {&H30, 1, &H32, 1, &H34, 2, &H38, 4, &H7F, 8, &H3E, 8, &H3B, 4, &H3D, 8, &H3A, 4, &H3C, 8, &H7A, 4}
        For i = 0 To fixedLen.Length - 1 Step 2
            If t = fixedLen(i) Then
                Dim nullable = If(t = &H32, &H68, If(t = &H3E OrElse t = &H3B, &H6D, If(t = &H3D OrElse t = &H3A, &H6F, If(t = &H3C OrElse t = &H7A, &H6E, &H26))))
                Return Fixed(nullable, Take(d, pos, fixedLen(i + 1)))
            End If
        Next
        Select Case t
            Case &H26, &H68, &H6D, &H6F, &H24, &H6E
                pos += 1
                Dim n = d(pos)
                pos += 1
                If n = 0 Then Return DBNull.Value
                Return Fixed(t, Take(d, pos, n))
            Case &H6A, &H6C
                Dim scale = d(pos + 2)
                pos += 3
                Dim n = d(pos)
                pos += 1
                If n = 0 Then Return DBNull.Value
                Dim b = Take(d, pos, n), m(15) As Byte
                Array.Copy(b, 1, m, 0, n - 1)
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), b(0) = 0, scale)
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max = U16(d, pos), lcid = If(t = &HA5 OrElse t = &HAD, 0, U16(d, pos + 2) Or ((d(pos + 4) And &HF) << 16))
                pos += If(lcid = 0, 2, 7)
                Dim b As Byte()
                If max = &HFFFF Then
                    Dim total = BitConverter.ToUInt64(d, pos)
                    pos += 8
                    If total = UInt64.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        Dim chunk = BitConverter.ToInt32(d, pos)
                        pos += 4
                        If chunk = 0 Then Exit Do
                        ms.Write(Take(d, pos, chunk), 0, chunk)
                    Loop
                    b = ms.ToArray()
                Else
                    Dim n = U16(d, pos)
                    pos += 2
                    If n = &HFFFF Then Return DBNull.Value
                    b = Take(d, pos, n)
                End If
                If t = &HA5 OrElse t = &HAD Then Return b
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(b), Ansi(lcid).GetString(b))
            Case &H63, &H23, &H22
                pos += If(t = &H22, 4, 9)
                Dim n = BitConverter.ToInt32(d, pos)
                pos += 4
                If n < 0 Then Return DBNull.Value
                Dim b = Take(d, pos, n)
                ' Legacy text parameters are always decoded as code page 936, and the collation
                ' bytes skipped above are ignored. SQL Server uses the code page of the
                ' parameter's collation.
                Return If(t = &H63, Encoding.Unicode.GetString(b), If(t = &H23, CObj(Encoding.GetEncoding(936).GetString(b)), b))
            Case &H28, &H29, &H2A, &H2B
                Dim scale = If(t = &H28, 0, CInt(d(pos)))
                If t <> &H28 Then pos += 1
                Dim n = d(pos)
                pos += 1
                If n = 0 Then Return DBNull.Value
                Dim b = Take(d, pos, n), tl = If(t = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim num = Function(off As Integer, len As Integer) As Long
                              Dim v = 0L
                              For k = len - 1 To 0 Step -1 : v = v * 256 + b(off + k) : Next
                              Return v
                          End Function
                Dim ticks = num(0, tl) * CLng(10 ^ (7 - scale))
                If t = &H29 Then Return New DateTime(1900, 1, 1).AddTicks(ticks)
                Dim dt = New DateTime(1, 1, 1).AddDays(num(tl, 3)).AddTicks(ticks)
                If t = &H2B Then dt = dt.AddMinutes(BitConverter.ToInt16(b, tl + 3))
                Return dt
        End Select
        ' Any TDS type not handled above, such as xml or table-valued parameters, fails here. SQL
        ' Server accepts those types.
        Throw New SqlFailure(8016, "The stand-in does not read parameters of TDS type 0x" & t.ToString("X2") & ".")
    End Function

    ''' <summary>The code page of a collation's locale, for varchar values.</summary>
    Private Shared Function Ansi(lcid As Integer) As Encoding
        Try
            Return Encoding.GetEncoding(New Globalization.CultureInfo(lcid).TextInfo.ANSICodePage)
        Catch ex As Exception
            Return Encoding.GetEncoding(936)
        End Try
    End Function

    Private Shared Function Take(d As Byte(), ByRef pos As Integer, n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(d, pos, b, 0, n)
        pos += n
        Return b
    End Function

    Private Shared Function Fixed(t As Integer, b As Byte()) As Object
        Select Case t
            Case &H26
                Select Case b.Length
                    Case 1 : Return b(0)
                    Case 2 : Return BitConverter.ToInt16(b, 0)
                    Case 4 : Return BitConverter.ToInt32(b, 0)
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
            Case &H68 : Return b(0) <> 0
            Case &H6D : Return If(b.Length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
            Case &H24 : Return New Guid(b)
            Case &H6E
                If b.Length = 4 Then Return BitConverter.ToInt32(b, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
            Case Else
                If b.Length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
        End Select
    End Function
End Class

''' <summary>Builds the tokens of one reply.</summary>
Public Class TdsWriter
    ''' <summary>Chinese_PRC_CI_AS</summary>
    Private Shared ReadOnly Collation As Byte() = {&H4, &H8, &HD0, &H0, &H0}
    Private ReadOnly ms As New MemoryStream
    Private lastDone As Integer = -1

    Public Sub B(x As Integer)
        ms.WriteByte(CByte(x And &HFF))
    End Sub
    Public Sub U16(x As Integer)
        B(x) : B(x >> 8)
    End Sub
    Public Sub I32(x As Integer)
        Bytes(BitConverter.GetBytes(x))
    End Sub
    Public Sub Bytes(b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub
    Public Sub BStr(v As String)
        B(v.Length) : Bytes(Encoding.Unicode.GetBytes(v))
    End Sub
    Public Sub UStr(v As String)
        U16(v.Length) : Bytes(Encoding.Unicode.GetBytes(v))
    End Sub
    Public Function ToArray() As Byte()
        Return ms.ToArray()
    End Function
    Public Sub Append(o As TdsWriter)
        Bytes(o.ToArray())
        If o.lastDone >= 0 Then lastDone = CInt(ms.Length) - CInt(o.ms.Length) + o.lastDone
    End Sub

    Private Sub Token(tok As Integer, body As TdsWriter)
        B(tok) : U16(CInt(body.ms.Length)) : Append(body)
    End Sub
    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim t As New TdsWriter
        t.B(type) : t.BStr(newValue) : t.BStr(oldValue)
        Token(&HE3, t)
    End Sub
    Public Sub EnvCollation()
        Dim t As New TdsWriter
        t.B(7) : t.B(5) : t.Bytes(Collation) : t.B(0)
        Token(&HE3, t)
    End Sub
    Public Sub ResetAck()
        Dim t As New TdsWriter
        t.B(18) : t.B(0) : t.B(0)
        Token(&HE3, t)
    End Sub
    Public Sub LoginAck()
        Dim t As New TdsWriter
        t.B(1) : t.Bytes({&H74, 0, 0, 4}) : t.BStr("Microsoft SQL Server") : t.Bytes({15, 0, 7, &HD0})
        Token(&HAD, t)
    End Sub
    Public Sub [Error](number As Integer, severity As Integer, message As String)
        Dim t As New TdsWriter
        t.I32(number) : t.B(1) : t.B(severity) : t.UStr(message) : t.BStr("ZENVANEX") : t.BStr("") : t.I32(1)
        Token(&HAA, t)
    End Sub
    Public Sub Done(tok As Integer, status As Integer, cmd As Integer, count As Long)
        B(tok) : U16(status) : U16(cmd) : Bytes(BitConverter.GetBytes(count))
        lastDone = CInt(ms.Length) - 12
    End Sub
    Public Sub ReturnStatus(v As Integer)
        B(&H79) : I32(v)
    End Sub
    ''' <summary>Marks the batch's last DONE as final, or adds one.</summary>
    Public Sub EndBatch()
        If lastDone >= 0 AndAlso lastDone = ms.Length - 12 Then
            ms.GetBuffer()(lastDone) = CByte(ms.GetBuffer()(lastDone) And &HFE)
        Else
            Done(&HFD, 0, 0, 0)
        End If
    End Sub

    Public Sub Result(r As Result, tok As Byte)
        If r.Columns IsNot Nothing Then
            B(&H81) : U16(r.Columns.Count)
            For Each c In r.Columns
                ' Every column is sent with user type 0 and flags 1 (nullable), whatever the data
                ' allows. SQL Server reports each column's real nullability.
                I32(0) : U16(1)
                Select Case c.Kind
                    Case "int" : B(&H26) : B(4)
                    Case "tinyint" : B(&H26) : B(1)
                    Case "smallint" : B(&H26) : B(2)
                    Case "bigint" : B(&H26) : B(8)
                    Case "bit" : B(&H68) : B(1)
                    Case "float" : B(&H6D) : B(8)
                    Case "guid" : B(&H24) : B(16)
                    Case "datetime" : B(&H6F) : B(8)
                    Case "decimal" : B(&H6A) : B(17) : B(38) : B(c.Size)
                    Case "ntext" : B(&H63) : I32(&H7FFFFFFE) : Bytes(Collation) : B(1) : UStr("T")
                    Case Else : B(&HE7) : U16(If(c.Size < 0, &HFFFF, c.Size * 2)) : Bytes(Collation)
                End Select
                BStr(c.Name)
            Next
            For Each row In r.Rows
                B(&HD1)
                For i = 0 To r.Columns.Count - 1
                    Value(r.Columns(i), row(i))
                Next
            Next
        End If
        Done(tok, 1 Or If(r.HasCount, &H10, 0), r.Cmd, r.Count)
    End Sub

    Private Sub Value(c As Column, v As Object)
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            Select Case c.Kind
                Case "ntext" : B(0)
                Case "nvarchar"
                    If c.Size < 0 Then Bytes(BitConverter.GetBytes(UInt64.MaxValue)) Else U16(&HFFFF)
                Case Else : B(0)
            End Select
            Return
        End If
        Select Case c.Kind
            Case "int", "tinyint", "smallint", "bigint"
                Dim n = If(TypeOf v Is Boolean, If(CBool(v), 1L, 0L), Convert.ToInt64(v, Globalization.CultureInfo.InvariantCulture))
                Dim size = If(c.Kind = "int", 4, If(c.Kind = "tinyint", 1, If(c.Kind = "smallint", 2, 8)))
                B(size)
                Bytes(BitConverter.GetBytes(n).Take(size).ToArray())
            Case "bit"
                B(1)
                If TypeOf v Is String Then B(If(CStr(v).Trim().ToLowerInvariant() = "true" OrElse Val(v) <> 0, 1, 0)) Else B(If(Convert.ToBoolean(v), 1, 0))
            Case "float"
                B(8) : Bytes(BitConverter.GetBytes(Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)))
            Case "guid"
                B(16)
                Bytes(If(TypeOf v Is Guid, CType(v, Guid), If(TypeOf v Is Byte(), New Guid(CType(v, Byte())), New Guid(CStr(v)))).ToByteArray())
            Case "datetime"
                Dim d As DateTime
                If TypeOf v Is DateTime Then
                    d = CDate(v)
                ElseIf Not Dates.TryParse(Convert.ToString(v), d) Then
                    Throw New FormatException("'" & v.ToString() & "' is not a date.")
                End If
                ' Earlier values are raised to the minimum of datetime. SQL Server refuses them
                ' with an out-of-range error instead.
                If d < New DateTime(1753, 1, 1) Then d = New DateTime(1753, 1, 1)
                Dim days = CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)
                Dim t = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                If t >= 25920000 Then days += 1 : t = 0
                B(8) : I32(days) : I32(CInt(t))
            Case "decimal"
                Dim m = Decimal.Round(Convert.ToDecimal(v, Globalization.CultureInfo.InvariantCulture) * CDec(10 ^ c.Size))
                Dim bits = Decimal.GetBits(Math.Abs(m))
                B(17) : B(If(m < 0, 0, 1)) : I32(bits(0)) : I32(bits(1)) : I32(bits(2)) : I32(0)
            Case Else
                Dim text = If(TypeOf v Is DateTime, Dates.Format(CDate(v)), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                Dim raw = Encoding.Unicode.GetBytes(text)
                If c.Kind = "ntext" Then
                    B(16) : Bytes(New Byte(23) {}) : I32(raw.Length) : Bytes(raw)
                ElseIf c.Size >= 0 Then
                    U16(raw.Length) : Bytes(raw)
                Else
                    Bytes(BitConverter.GetBytes(CLng(raw.Length)))
                    If raw.Length > 0 Then I32(raw.Length) : Bytes(raw)
                    I32(0)
                End If
        End Select
    End Sub
End Class
