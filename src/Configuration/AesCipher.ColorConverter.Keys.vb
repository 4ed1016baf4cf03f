' Builds grouped key strings from hardware identifier strings. Each builder takes an identifier,
' hashes it with ComputeSha256Bytes or ComputeReversedSha256, and takes a checksum of the same
' identifier with Crc32Table. It then writes the checksum bytes and the hash bytes as text, keeps
' the first 20 characters and splits them into five groups of four joined by separators. The
' builders differ in which identifier and hash functions they call, in the Strings.Flag index that
' gates the work, and in the Strings.Decode indexes for formats and separators. GetCachedKey runs
' the same steps once with fixed arguments and keeps the result in the shared _cachedGroupKey.
Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml

Namespace Configuration
Partial Friend NotInheritable Class AesCipher
    Partial Friend Class ColorConverter
#Region "public methods"
        ''' <summary>
        ''' Holds GetCachedKey's result for the life of the process; while it is still the empty
        ''' string it starts with, the next call rebuilds the key.
        ''' </summary>
        Friend Shared _cachedGroupKey As String = ""
        Friend Shared _groupKeyLoaded As Boolean = True
        Friend Shared _isEnabledSecondary As Boolean = True
        Friend Shared _isEnabledTertiary As Boolean = True
        Friend Shared _isDisabledFlag As Boolean = False
        '-----------------------------
        Friend Shared Function MakeLicenseKey(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
            ' The key is built only when Strings.Flag(412) returns False. Its input is the string
            ' from BuildBasicHardwareIdentifier, hashed with ComputeSha256Bytes.
            If Not Strings.Flag(412) Then
                key = BuildBasicHardwareIdentifier(useFirst, useSecond, useThird, useFourth)
                hash = ComputeSha256Bytes(key)
                ' BuildTable is called right before ComputeChecksum here, as in each sibling below
                ' that computes a checksum.
                Crc32Table.BuildTable()
                ' The checksum is taken over the identifier string itself, not over the hash.
                checksum = Crc32Table.ComputeChecksum(key)
                ' key is reused as the output buffer: cleared, then filled with the checksum bytes
                ' followed by the hash bytes, each byte formatted with the format string from
                ' Strings.Decode.
                key = ""
                Dim index As Integer
                For index = 0 To checksum.Length - 1
                    key += checksum(index).ToString(Strings.Decode(15856))
                Next
                Dim hashIndex As Integer
                For hashIndex = 0 To hash.Length - 1
                    key += hash(hashIndex).ToString(Strings.Decode(15864))
                Next
            End If
            ' Only the first 20 characters are kept; with fewer than 20, Substring throws
            ' ArgumentOutOfRangeException.
            key = key.Substring(0, 20)
            ' Five 4-character groups are joined by four decoded separators: a kept prefix
            ' ABCDEFGHIJKLMNOPQRST becomes ABCD, EFGH, IJKL, MNOP and QRST in that order, with a
            ' separator between each pair.
            key = key.Substring(0, 4) + Strings.Decode(15872) + key.Substring(4, 4) + Strings.Decode(15878) + key.Substring(8, 4) _
                    + Strings.Decode(15884) + key.Substring(12, 4) + Strings.Decode(15890) + key.Substring(16, 4)
            Return key
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyAlt(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
            ' Same steps as MakeLicenseKey, gated by Strings.Flag(416), but the identifier comes
            ' from BuildExtendedHardwareIdentifier.
            If Not Strings.Flag(416) Then
                key = BuildExtendedHardwareIdentifier(useFirst, useSecond, useThird, useFourth)
                hash = ComputeSha256Bytes(key)
                Crc32Table.BuildTable()
                checksum = Crc32Table.ComputeChecksum(key)
                key = ""
                Dim index As Integer
                For index = 0 To checksum.Length - 1
                    key += checksum(index).ToString(Strings.Decode(15896))
                Next
                Dim hashIndex As Integer
                For hashIndex = 0 To hash.Length - 1
                    key += hash(hashIndex).ToString(Strings.Decode(15904))
                Next
            End If
            key = key.Substring(0, 20)
            key = key.Substring(0, 4) + Strings.Decode(15912) + key.Substring(4, 4) + Strings.Decode(15918) + key.Substring(8, 4) _
                    + Strings.Decode(15924) + key.Substring(12, 4) + Strings.Decode(15930) + key.Substring(16, 4)
            Return key
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyDirect(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            ' Skips the checksum, truncation and grouping steps and returns whatever
            ' ComputeHashKey builds from the four flags.
            Return ComputeHashKey(useFirst, useSecond, useThird, useFourth)
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyB(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
            ' Uses BuildHardwareIdentifier and ComputeReversedSha256 in place of
            ' ComputeSha256Bytes, gated by Strings.Flag(420); the checksum still comes from the
            ' unhashed identifier.
            If Not Strings.Flag(420) Then
                key = BuildHardwareIdentifier(useFirst, useSecond, useThird, useFourth)
                hash = ComputeReversedSha256(key)
                Crc32Table.BuildTable()
                checksum = Crc32Table.ComputeChecksum(key)
                key = ""
                Dim index As Integer
                For index = 0 To checksum.Length - 1
                    key += checksum(index).ToString(Strings.Decode(15936))
                Next
                Dim hashIndex As Integer
                For hashIndex = 0 To hash.Length - 1
                    key += hash(hashIndex).ToString(Strings.Decode(15944))
                Next
            End If
            key = key.Substring(0, 20)
            key = key.Substring(0, 4) + Strings.Decode(15952) + key.Substring(4, 4) + Strings.Decode(15958) + key.Substring(8, 4) _
                    + Strings.Decode(15964) + key.Substring(12, 4) + Strings.Decode(15970) + key.Substring(16, 4)
            Return key
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyC(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
            ' BuildBasicHardwareIdentifier paired with ComputeReversedSha256, gated by
            ' Strings.Flag(424).
            If Not Strings.Flag(424) Then
                key = BuildBasicHardwareIdentifier(useFirst, useSecond, useThird, useFourth)
                hash = ComputeReversedSha256(key)
                Crc32Table.BuildTable()
                checksum = Crc32Table.ComputeChecksum(key)
                key = ""
                Dim index As Integer
                For index = 0 To checksum.Length - 1
                    key += checksum(index).ToString(Strings.Decode(15976))
                Next
                Dim hashIndex As Integer
                For hashIndex = 0 To hash.Length - 1
                    key += hash(hashIndex).ToString(Strings.Decode(15984))
                Next
            End If
            key = key.Substring(0, 20)
            key = key.Substring(0, 4) + Strings.Decode(15992) + key.Substring(4, 4) + Strings.Decode(15998) + key.Substring(8, 4) _
                    + Strings.Decode(16004) + key.Substring(12, 4) + Strings.Decode(16010) + key.Substring(16, 4)
            Return key
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyD(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
            ' BuildExtendedHardwareIdentifier paired with ComputeReversedSha256, gated by
            ' Strings.Flag(428).
            If Not Strings.Flag(428) Then
                key = BuildExtendedHardwareIdentifier(useFirst, useSecond, useThird, useFourth)
                hash = ComputeReversedSha256(key)
                Crc32Table.BuildTable()
                checksum = Crc32Table.ComputeChecksum(key)
                key = ""
                Dim index As Integer
                For index = 0 To checksum.Length - 1
                    key += checksum(index).ToString(Strings.Decode(16016))
                Next
                Dim hashIndex As Integer
                For hashIndex = 0 To hash.Length - 1
                    key += hash(hashIndex).ToString(Strings.Decode(16024))
                Next
            End If
            key = key.Substring(0, 20)
            key = key.Substring(0, 4) + Strings.Decode(16032) + key.Substring(4, 4) + Strings.Decode(16038) + key.Substring(8, 4) _
                    + Strings.Decode(16044) + key.Substring(12, 4) + Strings.Decode(16050) + key.Substring(16, 4)
            Return key
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyE(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
            ' BuildExtendedHardwareIdentifierAlt paired with ComputeReversedSha256, gated by
            ' Strings.Flag(432).
            If Not Strings.Flag(432) Then
                key = BuildExtendedHardwareIdentifierAlt(useFirst, useSecond, useThird, useFourth)
                hash = ComputeReversedSha256(key)
                Crc32Table.BuildTable()
                checksum = Crc32Table.ComputeChecksum(key)
                key = ""
                Dim index As Integer
                For index = 0 To checksum.Length - 1
                    key += checksum(index).ToString(Strings.Decode(16056))
                Next
                Dim hashIndex As Integer
                For hashIndex = 0 To hash.Length - 1
                    key += hash(hashIndex).ToString(Strings.Decode(16064))
                Next
            End If
            key = key.Substring(0, 20)
            key = key.Substring(0, 4) + Strings.Decode(16072) + key.Substring(4, 4) + Strings.Decode(16078) + key.Substring(8, 4) _
                    + Strings.Decode(16084) + key.Substring(12, 4) + Strings.Decode(16090) + key.Substring(16, 4)
            Return key
        End Function
#End Region

        '#####################################################################
#Region "private methods"
        ''' <summary>
        ''' The private constructor stops other code from creating instances; the members here are
        ''' Shared and are called on the class.
        ''' </summary>
        Private Sub New()
        End Sub

#End Region


#Region "helper functions"


        Public Shared Function ColorToRgbString(ByVal color As Color) As String
            ' Concatenates the red, green and blue bytes, each formatted with its own decoded
            ' format string. ParseColor reads the result back only when every component came out
            ' as three decimal digits.
            Return color.R.ToString(Strings.Decode(16096)) + color.G.ToString(Strings.Decode(16104)) + color.B.ToString(Strings.Decode(16112))
        End Function
        ' Read three-character blocks and convert to color
        Public Shared Function ParseColor(ByVal text As String) As Color
            ' Each 3-character block is parsed as a decimal byte, so 255128000 gives red 255,
            ' green 128 and blue 0 with full alpha. A block above 255 throws OverflowException,
            ' and text under 9 characters makes Substring throw.
            Return Color.FromArgb(Convert.ToByte(text.Substring(0, 3)), Convert.ToByte(text.Substring(3, 3)), _
                                  Convert.ToByte(text.Substring(6, 3)))
        End Function
        Public Shared Sub DrawIconAt(ByVal icon As Icon, ByVal graphics As Graphics)
            ' Draws the icon unscaled at the origin (0, 0) of the target surface.
            graphics.DrawIcon(icon, 0, 0)
        End Sub

#End Region

#Region "properties"

        Public Shared Function GetCachedKey() As String
            ' A non-empty cache returns at once, so the identifier is read and hashed only until a
            ' value has been stored.
            If _cachedGroupKey.Length > 0 Then
                Return _cachedGroupKey
            End If

            Try
                Dim key As String, hash As Byte(), checksum As Byte()
                ' Same steps as MakeLicenseKey, but with BuildHardwareIdentifier and the fixed
                ' arguments (True, True, True, False), the set the example program also passes.
                key = BuildHardwareIdentifier(True, True, True, False)
                hash = ComputeSha256Bytes(key)
                Crc32Table.BuildTable()
                checksum = Crc32Table.ComputeChecksum(key)
                key = ""
                Dim index As Integer
                For index = 0 To checksum.Length - 1
                    key += checksum(index).ToString(Strings.Decode(16120))
                Next
                Dim hashIndex As Integer
                For hashIndex = 0 To hash.Length - 1
                    key += hash(hashIndex).ToString(Strings.Decode(16128))
                Next
                key = key.Substring(0, 20)
                key = key.Substring(0, 4) + Strings.Decode(16136) + key.Substring(4, 4) + Strings.Decode(16142) + key.Substring(8, 4) _
                    + Strings.Decode(16148) + key.Substring(12, 4) + Strings.Decode(16154) + key.Substring(16, 4)
                ' Assigned only after every step has succeeded, so a partly built key never
                ' reaches the cache.
                _cachedGroupKey = key
            Catch
                ' Any exception in the steps above stores the string from Strings.Decode(16160) in
                ' the cache, and that string is then returned like a built key.
                _cachedGroupKey = Strings.Decode(16160)
            End Try

            Return _cachedGroupKey
        End Function

#End Region
    End Class
End Class
End Namespace
