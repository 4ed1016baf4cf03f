' Derives a grouped key from the hardware identifier that the four flags select. Its SHA-256 bytes
' and a checksum from Crc32Table are formatted, checksum first, into one string. The first 20
' characters are then cut into five blocks of four, joined by four separator strings.
Imports System.Management

Imports System.Security.Cryptography

Namespace Configuration
Partial Friend NotInheritable Class AesCipher
    Partial Friend Class ColorConverter
        Friend Shared Function BuildGroupedKey(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = AesCipher.BuildHardwareIdentifier(useFirst, useSecond, useThird, useFourth)
            Dim hash() As Byte = AesCipher.ComputeSha256Bytes(key)
            ' The table is built here, before ComputeChecksum uses it on the same key.
            AesCipher.Crc32Table.BuildTable()
            Dim checksum() As Byte = AesCipher.Crc32Table.ComputeChecksum(key)
            key = ""
            For index As Integer = 0 To checksum.Length - 1
                key &= checksum(index).ToString(Strings.GetString(15816))
            Next
            For hashIndex As Integer = 0 To hash.Length - 1
                key &= hash(hashIndex).ToString(Strings.GetString(15824))
            Next

            ' Substring throws ArgumentOutOfRangeException if the formatted text has fewer than 20
            ' characters. For text "ABCDEFGHIJKLMNOPQRST" the next step gives "ABCD", separator,
            ' "EFGH", separator, "IJKL", separator, "MNOP", separator, "QRST".
            key = key.Substring(0, 20)
            key = (key.Substring(0, 4) & Strings.GetString(15832) & key.Substring(4, 4) & Strings.GetString(15838) & key.Substring(8, 4) &
                Strings.GetString(15844) & key.Substring(12, 4) & Strings.GetString(15850) & key.Substring(16, 4))
            Return key
        End Function
    End Class
End Class
End Namespace
