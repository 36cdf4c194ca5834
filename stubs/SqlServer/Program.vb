' stubs/SqlServer: a small replacement of SQL Server for this project's tests and runs (SQL Server itself
' can't run here). It listens on 127.0.0.1:1433, speaks the part of TDS 7.4 that Mono's
' System.Data.SqlClient uses, and runs what it receives on a SQLite file through Mono.Data.Sqlite,
' translating only the T-SQL this project sends. On first start it builds the SQLite file from the
' T-SQL scripts in db/. User sa, password Zenvanex!2026, database Zenvanex.
'
'   mono SqlServer.exe [port] [--file=<SQLite file>]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Sub Main(args As String())
        Dim exeDir = AppDomain.CurrentDomain.BaseDirectory
        Dim port = 1433, dbFolder As String = Nothing, file As String = Nothing
        For Each a In args
            If a.StartsWith("--file=") Then
                file = a.Substring(7)
            ElseIf Not Integer.TryParse(a, port) Then
                Console.Error.WriteLine("unknown argument: " & a)
                Environment.Exit(2)
            End If
        Next
        Dim d = New DirectoryInfo(exeDir)
        While d IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(d.FullName, "db"))
            d = d.Parent
        End While
        If d IsNot Nothing Then dbFolder = Path.Combine(d.FullName, "db")
        If file Is Nothing Then file = Path.Combine(exeDir, "Zenvanex.sqlite")
        Dim store As New Store(Path.GetFullPath(file), dbFolder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port & ", data in " & Path.GetFullPath(file))
        Do
            Dim session As New Session(listener.AcceptTcpClient(), store, "sa", "Zenvanex!2026")
            Dim th As New Thread(AddressOf session.Serve) With {.IsBackground = True}
            th.Start()
        Loop
    End Sub
End Module
