' Stand-in for SQL Server, which can't be had on this machine: a TDS front end over SQLite. It
' answers the part of TDS 7.4 that System.Data.SqlClient uses (pre-login without encryption,
' login, SQL batches, sp_executesql calls, transactions, attention) and runs the T-SQL it is sent,
' translated to SQLite (TSql.vb), on a database file made from the site's schema.
'   SqlServer PORT DATABASE-FILE SCHEMA-FOLDER
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public DatabaseFile As String

    Sub Main(args As String())
        Dim port As Integer = CInt(args(0))
        DatabaseFile = Path.GetFullPath(args(1))
        If Not File.Exists(DatabaseFile) Then CreateDatabase(args(2))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port & ", database " & DatabaseFile)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Call New Session(client).Run())
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    ' Runs every *.sql file of the schema folder, in name order, batch by batch ("GO" lines part them).
    Sub CreateDatabase(schemaFolder As String)
        Directory.CreateDirectory(Path.GetDirectoryName(DatabaseFile))
        Dim building As String = DatabaseFile & ".new"
        IO.File.Delete(building)
        Using conn As New SqliteConnection("Data Source=" & building & ";Pooling=False")
            conn.Open()
            For Each file As String In Directory.GetFiles(schemaFolder, "*.sql").OrderBy(Function(f) f, StringComparer.Ordinal)
                For Each batch As String In Regex.Split(IO.File.ReadAllText(file), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If batch.Trim() = "" Then Continue For
                    Using cmd As SqliteCommand = conn.CreateCommand()
                        cmd.CommandText = TSql.ToSqlite(batch)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Next
        End Using
        IO.File.Move(building, DatabaseFile)
    End Sub
End Module
