' The Tiny Encryption Algorithm: the lookup SQL that a page hands to the browser (for the options
' of a list that follows another) is encrypted, so that only SQL the site wrote comes back.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public Class cTEA
        Private Const Delta As UInteger = &H9E3779B9UI

        ' The key's first 16 bytes (UTF-8, padded with zeros) as four words
        Private Shared Function KeyWords(key As String) As UInteger()
            Dim bytes(15) As Byte
            Dim k As Byte() = Encoding.UTF8.GetBytes(key)
            Array.Copy(k, bytes, Math.Min(16, k.Length))
            Return {BitConverter.ToUInt32(bytes, 0), BitConverter.ToUInt32(bytes, 4), BitConverter.ToUInt32(bytes, 8), BitConverter.ToUInt32(bytes, 12)}
        End Function

        ' The text (UTF-8, padded with zeros to whole blocks) encrypted, as hexadecimal digits
        Public Shared Function Encrypt(data As String, key As String) As String
            Dim k As UInteger() = KeyWords(key)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(data)
            Array.Resize(bytes, ((bytes.Length + 7) \ 8) * 8)
            Dim result As New StringBuilder()
            For i As Integer = 0 To bytes.Length - 1 Step 8
                Dim v0 As UInteger = BitConverter.ToUInt32(bytes, i), v1 As UInteger = BitConverter.ToUInt32(bytes, i + 4), sum As UInteger = 0
                For round As Integer = 1 To 32
                    sum = Add(sum, Delta)
                    v0 = Add(v0, Mix(v1, sum, k(0), k(1)))
                    v1 = Add(v1, Mix(v0, sum, k(2), k(3)))
                Next
                result.Append(v0.ToString("x8")).Append(v1.ToString("x8"))
            Next
            Return result.ToString()
        End Function

        ' The text back from what Encrypt made; Nothing when it is not such a text
        Public Shared Function Decrypt(data As String, key As String) As String
            If data Is Nothing OrElse data.Length Mod 16 <> 0 OrElse Not Regex.IsMatch(data, "^[0-9a-f]*$") Then Return Nothing
            Dim k As UInteger() = KeyWords(key)
            Dim bytes As New List(Of Byte)
            For i As Integer = 0 To data.Length - 1 Step 16
                Dim v0 As UInteger = Convert.ToUInt32(data.Substring(i, 8), 16), v1 As UInteger = Convert.ToUInt32(data.Substring(i + 8, 8), 16)
                Dim sum As UInteger = CUInt((CULng(Delta) * 32UL) And &HFFFFFFFFUL)
                For round As Integer = 1 To 32
                    v1 = Subtract(v1, Mix(v0, sum, k(2), k(3)))
                    v0 = Subtract(v0, Mix(v1, sum, k(0), k(1)))
                    sum = Subtract(sum, Delta)
                Next
                bytes.AddRange(BitConverter.GetBytes(v0)) : bytes.AddRange(BitConverter.GetBytes(v1))
            Next
            Return Encoding.UTF8.GetString(bytes.ToArray()).TrimEnd(ChrW(0))
        End Function

        Private Shared Function Mix(v As UInteger, sum As UInteger, k0 As UInteger, k1 As UInteger) As UInteger
            Dim a As ULong = (CULng(v) << 4 And &HFFFFFFFFUL) + k0, b As ULong = CULng(v) + sum, c As ULong = (v >> 5) + CULng(k1)
            Return CUInt(((a And &HFFFFFFFFUL) Xor (b And &HFFFFFFFFUL) Xor (c And &HFFFFFFFFUL)) And &HFFFFFFFFUL)
        End Function

        Private Shared Function Add(a As UInteger, b As UInteger) As UInteger
            Return CUInt((CULng(a) + b) And &HFFFFFFFFUL)
        End Function

        Private Shared Function Subtract(a As UInteger, b As UInteger) As UInteger
            Return CUInt((CULng(a) + &H100000000UL - b) And &HFFFFFFFFUL)
        End Function
    End Class
End Class
