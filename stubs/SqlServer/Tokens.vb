' Part of the SQL Server stand-in: writes the TDS tokens of an answer, and reads the typed values of
' RPC parameters.
Imports System.Numerics

Public Class Tokens
    Inherits BinaryWriter
    Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' Latin1_General, case-insensitive
    Friend Shared ReadOnly Epoch As New DateTime(1900, 1, 1)

    Public Sub New()
        MyBase.New(New MemoryStream(), Encoding.Unicode)
    End Sub

    Public Function ToArray() As Byte()
        Flush()
        Return DirectCast(BaseStream, MemoryStream).ToArray()
    End Function

    Public Sub BVarChar(s As String)
        Write(CByte(s.Length)) : Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Write(CByte(&HE3)) : Write(CShort(3 + 2 * (newValue.Length + oldValue.Length)))
        Write(CByte(type)) : BVarChar(newValue) : BVarChar(oldValue)
    End Sub

    ' Begin (8), commit (9) or rollback (10) of a transaction: the descriptor is new or old value.
    Public Sub TransactionChange(type As Integer, id As Long, begin As Boolean)
        Write(CByte(&HE3)) : Write(CShort(11)) : Write(CByte(type))
        If begin Then Write(CByte(8)) : Write(id) : Write(CByte(0)) Else Write(CByte(0)) : Write(CByte(8)) : Write(id)
    End Sub

    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        Write(CByte(token)) : Write(CUShort(status)) : Write(CUShort(curCmd)) : Write(count)
    End Sub

    Public Sub ErrorToken(text As String)
        Dim server As String = "stand-in"
        Write(CByte(&HAA)) : Write(CUShort(4 + 1 + 1 + 2 + text.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        Write(50000) : Write(CByte(1)) : Write(CByte(16))
        Write(CUShort(text.Length)) : Write(Encoding.Unicode.GetBytes(text))
        BVarChar(server) : BVarChar("") : Write(1)
    End Sub

    ' A column's TDS type: I(nt, Size bytes), B(it), F(loat), D(ecimal, Scale), M(oney), T (datetime),
    ' S(tring, MaxLength bytes, or PLP when 0) or X (binary, PLP).
    Private Structure Column
        Public Kind As Char, Size As Integer, Scale As Integer
    End Structure

    ''' <summary>
    ''' SQL Server sends each column's real type; here the type is guessed from the declared SQLite
    ''' type name by substring, in the order below, and an expression column whose values are all
    ''' null becomes a string.
    ''' </summary>
    Private Shared Function ColumnOf(declared As String, values As IEnumerable(Of Object)) As Column
        Dim t As String = declared.ToLowerInvariant()
        Dim args As Match = Regex.Match(t, "\((\d+|max)(?:\s*,\s*(\d+))?\)")
        Dim c As New Column With {.Kind = "S"c}
        If t = "" OrElse t = "blob" Then ' an expression: typed from its values
            Dim sample As Object = values.FirstOrDefault(Function(v) v IsNot Nothing)
            If TypeOf sample Is Long Then
                c.Kind = "I"c
                c.Size = If(values.All(Function(v) v Is Nothing OrElse (CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue)), 4, 8)
            ElseIf TypeOf sample Is Double Then
                c.Kind = "F"c
            ElseIf TypeOf sample Is Byte() Then
                c.Kind = "X"c
            End If
        ElseIf t.Contains("bigint") Then
            c.Kind = "I"c : c.Size = 8
        ElseIf t.Contains("smallint") Then
            c.Kind = "I"c : c.Size = 2
        ElseIf t.Contains("tinyint") Then
            c.Kind = "I"c : c.Size = 1
        ElseIf t.Contains("int") Then
            c.Kind = "I"c : c.Size = 4
        ElseIf t.Contains("bit") Then
            c.Kind = "B"c
        ElseIf t.Contains("float") OrElse t.Contains("real") OrElse t.Contains("double") Then
            c.Kind = "F"c
        ElseIf t.Contains("money") Then
            c.Kind = "M"c
        ElseIf t.Contains("decimal") OrElse t.Contains("numeric") Then
            c.Kind = "D"c : c.Scale = If(args.Groups(2).Success, CInt(args.Groups(2).Value), 0)
        ElseIf t.Contains("date") Then
            ' Any declared type that contains date, such as date, smalldatetime or datetime2, goes
            ' out as datetime, where SQL Server sends each one in its own type.
            c.Kind = "T"c
        ElseIf t.Contains("binary") OrElse t.Contains("image") OrElse t.Contains("blob") Then
            c.Kind = "X"c
        ElseIf args.Success AndAlso args.Groups(1).Value <> "max" AndAlso CInt(args.Groups(1).Value) <= 4000 Then
            c.Size = CInt(args.Groups(1).Value) * 2
        End If
        Return c
    End Function

    ' COLMETADATA, then a ROW a row; returns the number of rows.
    Public Function ResultSet(reader As SqliteDataReader) As Long
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            For i As Integer = 0 To reader.FieldCount - 1
                row(i) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
            Next
            rows.Add(row)
        End While
        Dim columns(reader.FieldCount - 1) As Column
        Write(CByte(&H81)) : Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            Dim index As Integer = i
            columns(i) = ColumnOf(reader.GetDataTypeName(i), rows.Select(Function(r) r(index)))
            ' Every column is flagged nullable with user type 0; SQL Server clears the nullable
            ' flag for NOT NULL columns.
            Write(0) : Write(CUShort(1)) ' user type; nullable
            Dim c As Column = columns(i)
            Select Case c.Kind
                Case "I"c : Write(CByte(&H26)) : Write(CByte(c.Size))
                Case "B"c : Write(CByte(&H68)) : Write(CByte(1))
                Case "F"c : Write(CByte(&H6D)) : Write(CByte(8))
                Case "M"c : Write(CByte(&H6E)) : Write(CByte(8))
                ' Decimals always go out with precision 38 and the declared scale, not with the
                ' declared precision.
                Case "D"c : Write(CByte(&H6A)) : Write(CByte(17)) : Write(CByte(38)) : Write(CByte(c.Scale))
                Case "T"c : Write(CByte(&H6F)) : Write(CByte(8))
                ' All text goes out as nvarchar with this one collation, even for char and varchar
                ' columns, which SQL Server sends as varchar with their own collation.
                Case "S"c : Write(CByte(&HE7)) : Write(CUShort(If(c.Size = 0, &HFFFF, c.Size))) : Write(Collation)
                Case "X"c : Write(CByte(&HA5)) : Write(CUShort(&HFFFF))
            End Select
            BVarChar(reader.GetName(i))
        Next
        For Each row As Object() In rows
            Write(CByte(&HD1))
            For i As Integer = 0 To row.Length - 1
                WriteValue(columns(i), row(i))
            Next
        Next
        Return rows.Count
    End Function

    Private Sub WriteValue(c As Column, v As Object)
        If v Is Nothing Then
            Select Case c.Kind
                Case "S"c : If c.Size = 0 Then Write(-1L) Else Write(CUShort(&HFFFF))
                Case "X"c : Write(-1L)
                Case Else : Write(CByte(0))
            End Select
            Return
        End If
        Select Case c.Kind
            Case "I"c
                Dim n As Long = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                Write(CByte(c.Size)) : Write(BitConverter.GetBytes(n), 0, c.Size)
            Case "B"c
                Dim s As String = Convert.ToString(v, CultureInfo.InvariantCulture)
                Write(CByte(1)) : Write(CByte(If(s = "0" OrElse s.Equals("false", StringComparison.OrdinalIgnoreCase), 0, 1)))
            Case "F"c
                Write(CByte(8)) : Write(Convert.ToDouble(v, CultureInfo.InvariantCulture))
            Case "M"c
                Dim n As Long = CLng(Convert.ToDecimal(v, CultureInfo.InvariantCulture) * 10000D)
                Write(CByte(8)) : Write(CInt(n >> 32)) : Write(CUInt(n And &HFFFFFFFFL))
            Case "D"c
                Dim d As Decimal = Convert.ToDecimal(v, CultureInfo.InvariantCulture)
                Dim n As New BigInteger(Math.Round(Math.Abs(d) * CDec(Math.Pow(10, c.Scale))))
                Dim bytes(15) As Byte
                n.ToByteArray().Take(16).ToArray().CopyTo(bytes, 0)
                Write(CByte(17)) : Write(CByte(If(d < 0, 0, 1))) : Write(bytes)
            Case "T"c
                Dim d As DateTime = If(TypeOf v Is String, DateTime.Parse(CStr(v), CultureInfo.InvariantCulture), Convert.ToDateTime(v))
                Write(CByte(8)) : Write((d.Date - Epoch).Days) : Write(CUInt(Math.Min(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3), 25919999)))
            Case "S"c
                Dim bytes As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture))
                If c.Size = 0 Then Plp(bytes) Else Write(CUShort(bytes.Length)) : Write(bytes)
            Case "X"c
                Plp(If(TryCast(v, Byte()), Encoding.UTF8.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture))))
        End Select
    End Sub

    ' A partially length-prefixed value: its length, one chunk, the terminator.
    Private Sub Plp(bytes As Byte())
        Write(CLng(bytes.Length))
        If bytes.Length > 0 Then Write(bytes.Length) : Write(bytes)
        Write(0)
    End Sub
End Class

Public Module TdsValue
    ' Reads a parameter's TYPE_INFO and value; returns what SQLite stores for it (Nothing for null).
    Public Function Read(r As BinaryReader) As Object
        Dim type As Integer = r.ReadByte()
        Dim maxLength As Integer = 0, scale As Integer = 0
        Select Case type
            Case &H30 : maxLength = 1
            Case &H34 : maxLength = 2
            Case &H38 : maxLength = 4
            Case &H7F, &H3E, &H3D, &H3C : maxLength = 8
            Case &H32 : maxLength = 1
            Case &H3B, &H3A, &H7A : maxLength = 4
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24 : r.ReadByte()
            Case &H6A, &H6C : r.ReadByte() : r.ReadByte() : scale = r.ReadByte()
            Case &H29, &H2A, &H2B : scale = r.ReadByte()
            Case &HE7, &HA7, &HEF, &HAF : maxLength = r.ReadUInt16() : r.ReadBytes(5)
            Case &HA5, &HAD : maxLength = r.ReadUInt16()
            Case &H63, &H23 : r.ReadInt32() : r.ReadBytes(5)
            Case &H22 : r.ReadInt32()
        End Select
        Dim data As Byte()
        Select Case type
            Case &H30, &H34, &H38, &H7F, &H3E, &H3D, &H3C, &H32, &H3B, &H3A, &H7A
                data = r.ReadBytes(maxLength)
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                If maxLength = &HFFFF Then
                    data = ReadPlp(r)
                Else
                    Dim length As Integer = r.ReadUInt16()
                    data = If(length = &HFFFF, Nothing, r.ReadBytes(length))
                End If
            Case &H63, &H23, &H22
                Dim length As Integer = r.ReadInt32()
                data = If(length = -1, Nothing, r.ReadBytes(length))
            Case Else
                Dim length As Integer = r.ReadByte()
                data = If(length = 0, Nothing, r.ReadBytes(length))
        End Select
        If data Is Nothing Then Return Nothing
        Select Case type
            Case &H30, &H34, &H38, &H7F, &H26
                Dim bytes(7) As Byte
                data.CopyTo(bytes, 0)
                If (data(data.Length - 1) And &H80) <> 0 AndAlso data.Length > 1 Then
                    For i As Integer = data.Length To 7 : bytes(i) = &HFF : Next
                End If
                Return BitConverter.ToInt64(bytes, 0)
            Case &H32, &H68 : Return CLng(If(data(0) = 0, 0, 1))
            Case &H3B, &H3E, &H6D : Return If(data.Length = 4, BitConverter.ToSingle(data, 0), BitConverter.ToDouble(data, 0))
            Case &H3C, &H7A, &H6E
                Dim n As Long = If(data.Length = 4, BitConverter.ToInt32(data, 0), (CLng(BitConverter.ToInt32(data, 0)) << 32) Or BitConverter.ToUInt32(data, 4))
                Return n / 10000.0
            Case &H6A, &H6C
                Dim n As New BigInteger(data.Skip(1).Concat({CByte(0)}).ToArray())
                ' Decimal parameters come out as a Double, so any digits past its precision are
                ' lost, where SQL Server keeps the exact decimal.
                Return If(data(0) = 0, -1, 1) * CDbl(n) / Math.Pow(10, scale)
            Case &H3D, &H3A, &H6F
                Dim d As DateTime
                If data.Length = 4 Then
                    d = Tokens.Epoch.AddDays(BitConverter.ToUInt16(data, 0)).AddMinutes(BitConverter.ToUInt16(data, 2))
                Else
                    d = Tokens.Epoch.AddDays(BitConverter.ToInt32(data, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(data, 4) / 0.3))
                End If
                Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
            Case &H28, &H2A, &H2B
                Dim timeLength As Integer = If(type = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                Dim ticks As Long = 0
                For i As Integer = timeLength - 1 To 0 Step -1 : ticks = ticks * 256 + data(i) : Next
                Dim days As Integer = data(timeLength) + data(timeLength + 1) * 256 + data(timeLength + 2) * 65536
                Dim d As DateTime = New DateTime(1, 1, 1).AddDays(days).AddTicks(CLng(ticks * Math.Pow(10, 7 - scale)))
                Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
            Case &H24 : Return New Guid(data).ToString()
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(data)
            Case &HA7, &HAF, &H23 : Return Encoding.Latin1.GetString(data)
            Case Else : Return data
        End Select
    End Function

    Private Function ReadPlp(r As BinaryReader) As Byte()
        If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream()
        Do
            Dim chunk As Integer = r.ReadInt32()
            If chunk = 0 Then Return data.ToArray()
            data.Write(r.ReadBytes(chunk), 0, chunk)
        Loop
    End Function
End Module
