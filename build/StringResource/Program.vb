' Build step of src/App.vbproj. The compiled pages (src/ASP/*.vb) write their static markup as
' slices (offset, size) of one string resource: the Win32 resource of type 0xEBB, name 101,
' language 0. The text source holds the slices; each starts with a line "@@ offset size" followed by
' exactly size bytes (UTF-8) and a line break. The resource is as long as the furthest slice the
' pages read; bytes no slice uses are spaces.
'   StringResource SOURCE OUTPUT.res PAGE.vb...
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Module Program
    Function Main(args As String()) As Integer
        Dim source As String = args(0), output As String = args(1)
        Dim length As Integer = 0
        For Each page As String In args.Skip(2)
            For Each m As Match In Regex.Matches(File.ReadAllText(page), "WriteUTF8ResourceString\(\w+, (\d+), (\d+),")
                length = Math.Max(length, CInt(m.Groups(1).Value) + CInt(m.Groups(2).Value))
            Next
        Next
        Dim data As Byte() = Encoding.ASCII.GetBytes(New String(" "c, length))
        Dim text As Byte() = File.ReadAllBytes(source)
        Dim pos As Integer = 0
        While pos < text.Length
            Dim eol As Integer = Array.IndexOf(text, CByte(10), pos)
            If eol < 0 Then eol = text.Length
            Dim header As String = Encoding.ASCII.GetString(text, pos, eol - pos).TrimEnd(ChrW(13))
            pos = eol + 1
            If header = "" Then Continue While
            Dim parts As String() = header.Split(" "c)
            If parts.Length <> 3 OrElse parts(0) <> "@@" Then
                Console.Error.WriteLine(source & ": error: expected ""@@ offset size"", found """ & header & """")
                Return 1
            End If
            Dim offset As Integer = CInt(parts(1)), size As Integer = CInt(parts(2))
            If offset + size > length OrElse pos + size > text.Length OrElse
               (pos + size < text.Length AndAlso text(pos + size) <> 10 AndAlso text(pos + size) <> 13) Then
                Console.Error.WriteLine(source & ": error: the slice at " & offset & " is not " & size & " bytes long, or lies past the resource")
                Return 1
            End If
            Array.Copy(text, pos, data, offset, size)
            pos += size
        End While
        ' A .res file: an empty header entry, then the one resource entry and its data.
        Using w As New BinaryWriter(File.Create(output))
            w.Write(0) : w.Write(32) : w.Write(&HFFFF) : w.Write(&HFFFF) : w.Write(New Byte(15) {})
            w.Write(data.Length) : w.Write(32)
            w.Write(CUShort(&HFFFF)) : w.Write(CUShort(&HEBB))
            w.Write(CUShort(&HFFFF)) : w.Write(CUShort(101))
            w.Write(0) : w.Write(CUShort(&H30)) : w.Write(CUShort(0)) : w.Write(0) : w.Write(0)
            w.Write(data)
            w.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
        Return 0
    End Function
End Module
