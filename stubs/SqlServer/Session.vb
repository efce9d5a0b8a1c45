' Part of the SQL Server stand-in: one client connection. It reads TDS messages, runs their SQL on
' its own SQLite connection and answers with TDS tokens.
Imports System.Net.Sockets

Public Class Session
    Private Const PacketSize As Integer = 4096
    Private ReadOnly Client As TcpClient
    Private ReadOnly Stream As NetworkStream
    Private Db As SqliteConnection
    Private TransactionId As Long

    Public Sub New(client As TcpClient)
        Me.Client = client
        Stream = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Using Client
                Db = New SqliteConnection("Data Source=" & DatabaseFile & ";Pooling=False")
                Db.Open()
                Do
                    Dim type As Integer
                    Dim message As Byte() = ReadMessage(type)
                    If message Is Nothing Then Exit Do
                    Select Case type
                        Case &H12 : Send(PreLoginAnswer())
                        ' Every login gets this success answer, whatever user, password or
                        ' database it carries; SQL Server checks the credentials and answers a bad
                        ' login with an error.
                        Case &H10 : Send(LoginAnswer())
                        Case &H1 : Send(Batch(message))
                        Case &H3 : Send(Rpc(message))
                        Case &HE : Send(TransactionRequest(message))
                        Case &H6 : Dim w As New Tokens() : w.Done(&HFD, &H20, 0, 0) : Send(w)
                    End Select
                Loop
            End Using
        Catch ex As IOException
        Finally
            If Db IsNot Nothing Then Db.Dispose()
        End Try
    End Sub

    ' A whole message: the payloads of its packets, up to the one marked end of message.
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadExactly(header) Then Return Nothing
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadExactly(body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadExactly(buffer As Byte()) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim n As Integer = Stream.Read(buffer, done, buffer.Length - done)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ' Sends a tabular result, cut into packets.
    Private Sub Send(tokens As Tokens)
        Dim data As Byte() = tokens.ToArray()
        Dim pos As Integer = 0, packetId As Integer = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last As Boolean = pos + size = data.Length
            Dim packet(size + 7) As Byte
            packet(0) = 4 : packet(1) = If(last, 1, 0)
            packet(2) = CByte((size + 8) >> 8) : packet(3) = CByte((size + 8) And 255)
            packet(6) = CByte(packetId And 255)
            Array.Copy(data, pos, packet, 8, size)
            Stream.Write(packet, 0, packet.Length)
            pos += size : packetId += 1
            If last Then Exit Do
        Loop
    End Sub

    Private Function PreLoginAnswer() As Tokens
        Dim w As New Tokens()
        ' Options: version, encryption (not supported), instance, MARS (off); then their data.
        For Each opt In {(0, 21, 6), (1, 27, 1), (2, 28, 1), (4, 29, 1)}
            w.Write(CByte(opt.Item1)) : w.Write(CByte(0)) : w.Write(CByte(opt.Item2)) : w.Write(CByte(0)) : w.Write(CByte(opt.Item3))
        Next
        w.Write(CByte(&HFF))
        ' The encryption byte answers not supported whatever the client asked, so a client that
        ' requires encryption fails here; SQL Server can negotiate TLS at this step.
        w.Write(New Byte() {16, 0, 0, 0, 0, 0, 2, 0, 0})
        Return w
    End Function

    Private Function LoginAnswer() As Tokens
        Dim w As New Tokens()
        Dim progName As String = "SQL Server stand-in"
        w.Write(CByte(&HAD)) : w.Write(CShort(10 + progName.Length * 2))
        w.Write(CByte(1)) : w.Write(New Byte() {&H74, 0, 0, 4}) : w.BVarChar(progName) : w.Write(New Byte() {16, 0, 0, 0})
        ' The database change always names TravelSystem; SQL Server switches to the database that
        ' the login asked for and reports that one.
        w.EnvChange(1, "TravelSystem", "master")
        w.Write(CByte(&HE3)) : w.Write(CShort(3 + Tokens.Collation.Length)) : w.Write(CByte(7))
        w.Write(CByte(Tokens.Collation.Length)) : w.Write(Tokens.Collation) : w.Write(CByte(0))
        w.EnvChange(4, PacketSize.ToString(), PacketSize.ToString())
        w.Done(&HFD, 0, 0, 0)
        Return w
    End Function

    ' Skips the ALL_HEADERS block at the start of a batch, RPC or transaction request.
    Private Shared Function SkipHeaders(message As Byte()) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    Private Function Batch(message As Byte()) As Tokens
        Dim start As Integer = SkipHeaders(message)
        Return Execute(Encoding.Unicode.GetString(message, start, message.Length - start), New List(Of SqliteParameter), False)
    End Function

    ' A remote procedure call: sp_executesql, with the statement, its parameter list, then the
    ' parameters' values.
    Private Function Rpc(message As Byte()) As Tokens
        Dim r As New BinaryReader(New MemoryStream(message))
        r.BaseStream.Position = SkipHeaders(message)
        Dim nameLength As Integer = r.ReadUInt16()
        Dim name As String = If(nameLength = &HFFFF, If(r.ReadUInt16() = 10, "sp_executesql", "?"), Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2)))
        r.ReadUInt16()
        Dim values As New List(Of (Name As String, Value As Object))
        While r.BaseStream.Position < message.Length
            Dim paramName As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            values.Add((paramName, TdsValue.Read(r)))
        End While
        If Not name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' Any procedure other than sp_executesql is refused, including calls made by an ID
            ' other than 10; SQL Server runs them.
            Return ErrorResult("Only sp_executesql can be called here, not " & name, True)
        End If
        Dim parameters As New List(Of SqliteParameter)
        For Each v In values.Skip(2)
            parameters.Add(New SqliteParameter(v.Name, If(v.Value, DBNull.Value)))
        Next
        Return Execute(CStr(values(0).Value), parameters, True)
    End Function

    ' Begin, commit or roll back the connection's transaction.
    Private Function TransactionRequest(message As Byte()) As Tokens
        Dim request As Integer = BitConverter.ToUInt16(message, SkipHeaders(message))
        Dim w As New Tokens()
        Try
            ' Only begin (5), commit (7) and rollback (8) are acted on; any other request, such as
            ' a save point, gets a bare DONE, while SQL Server would carry it out.
            Select Case request
                Case 5
                    Run("BEGIN")
                    TransactionId += 1
                    w.TransactionChange(8, TransactionId, True)
                Case 7, 8
                    Run(If(request = 7, "COMMIT", "ROLLBACK"))
                    w.TransactionChange(If(request = 7, 9, 10), TransactionId, False)
            End Select
        Catch ex As SqliteException
            Return ErrorResult(ex.Message, False)
        End Try
        w.Done(&HFD, 0, 0, 0)
        Return w
    End Function

    Private Sub Run(sql As String)
        Using cmd As SqliteCommand = Db.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function ErrorResult(text As String, inProc As Boolean) As Tokens
        Dim w As New Tokens()
        w.ErrorToken(text)
        w.Done(If(inProc, &HFE, &HFD), 2, 0, 0)
        Return w
    End Function

    ' Runs each statement of the batch: a result set for those that return rows, a row count for
    ' the others. The first failing statement ends the batch with an error.
    Private Function Execute(sql As String, parameters As List(Of SqliteParameter), inProc As Boolean) As Tokens
        Dim w As New Tokens()
        Dim doneToken As Integer = If(inProc, &HFF, &HFD)
        Try
            For Each statement As String In TSql.Statements(sql)
                Using cmd As SqliteCommand = Db.CreateCommand()
                    cmd.CommandText = statement
                    For Each p As SqliteParameter In parameters
                        cmd.Parameters.Add(New SqliteParameter(p.ParameterName, p.Value))
                    Next
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        If reader.FieldCount > 0 Then
                            Dim count As Long = w.ResultSet(reader)
                            w.Done(doneToken, &H11, &HC1, count)
                        Else
                            Dim verb As String = statement.TrimStart().Split(" "c, ChrW(13), ChrW(10), ChrW(9))(0).ToUpperInvariant()
                            Dim curCmd As Integer = If(verb = "INSERT", &HC3, If(verb = "DELETE", &HC4, If(verb = "UPDATE", &HC5, 0)))
                            w.Done(doneToken, If(curCmd = 0, 1, &H11), curCmd, Math.Max(reader.RecordsAffected, 0))
                        End If
                    End Using
                End Using
            Next
        Catch ex As Exception When TypeOf ex Is SqliteException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException
            Return ErrorResult(ex.Message, inProc)
        End Try
        If inProc Then
            w.Write(CByte(&H79)) : w.Write(0)
            w.Done(&HFE, 0, 0, 0)
        Else
            w.Done(&HFD, 0, 0, 0)
        End If
        Return w
    End Function
End Class
