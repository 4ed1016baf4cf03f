Imports NUnit.Framework
Imports Configuration

<TestFixture>
Public Class KeyTests
    <Test>
    Public Sub Crc32MatchesTheStandardCheckValues()
        AesCipher.Crc32Table.BuildTable()
        ' The CRC-32 of no input is 0; zlib's crc32 of the UTF-16 bytes of "123456789" is A290E877.
        Assert.AreEqual(New Byte() {0, 0, 0, 0}, AesCipher.Crc32Table.ComputeChecksum(""))
        Assert.AreEqual(New Byte() {&HA2, &H90, &HE8, &H77}, AesCipher.Crc32Table.ComputeChecksum("123456789"))
    End Sub

    ' The digits of the identifier's CRC-32 and then of its SHA-256, cut to 20 characters.
    Private Shared Function ExpectedKey(ByVal identifier As String) As String
        Dim digits As String = ""
        For Each value As Byte In AesCipher.Crc32Table.ComputeChecksum(identifier)
            digits &= value.ToString()
        Next
        For Each value As Byte In AesCipher.ComputeSha256Bytes(identifier)
            digits &= value.ToString()
        Next
        Return digits.Substring(0, 20)
    End Function

    <Test>
    Public Sub GroupedKeysAreMadeFromTheBuildersIdentifier()
        Dim grouped As String = AesCipher.ColorConverter.BuildGroupedKey(True, True, True, False)
        Assert.AreEqual(20, grouped.Length)
        Assert.AreEqual(ExpectedKey(AesCipher.BuildHardwareIdentifier(True, True, True, False)), grouped)
        Dim licenseKey As String = AesCipher.ColorConverter.MakeLicenseKey(True, False, True, True)
        Assert.AreEqual(ExpectedKey(AesCipher.BuildBasicHardwareIdentifier(True, False, True, True)), licenseKey)
    End Sub
End Class
