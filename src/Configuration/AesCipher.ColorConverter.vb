Imports System.Management

Imports System.Security.Cryptography

Namespace Configuration
Partial Friend NotInheritable Class AesCipher
    Partial Friend Class ColorConverter
        ''' <summary>
        ''' CRC bytes come first, then SHA-256 bytes, and only the first 20 characters are kept. The
        ''' 32 hash bytes give at least 20 characters when each byte formats to one or more.
        ''' </summary>
        Friend Shared Function BuildGroupedKey(ByVal b As Boolean, ByVal e As Boolean, ByVal i As Boolean, ByVal j As Boolean) As String
            Dim o As String = AesCipher.BuildHardwareIdentifier(b, e, i, j)
            Dim hash() As Byte = AesCipher.ComputeSha256Bytes(o)
            AesCipher.Crc32Table.BuildTable()
            Dim b2() As Byte = AesCipher.Crc32Table.ComputeChecksum(o)
            o = ""
            For i2 As Integer = 0 To b2.Length - 1
                o &= b2(i2).ToString(Strings.GetString(15816))
            Next
            For i3 As Integer = 0 To hash.Length - 1
                o &= hash(i3).ToString(Strings.GetString(15824))
            Next

            o = o.Substring(0, 20)
            ' Characters 0–3, 4–7, 8–11, 12–15 and 16–19 form five groups of four.
            o = (o.Substring(0, 4) & Strings.GetString(15832) & o.Substring(4, 4) & Strings.GetString(15838) & o.Substring(8, 4) &
                Strings.GetString(15844) & o.Substring(12, 4) & Strings.GetString(15850) & o.Substring(16, 4))
            Return o
        End Function
    End Class
End Class
End Namespace
