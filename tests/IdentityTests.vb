' Rebuilds the hardware identifiers and hash keys of AesCipher and SystemInfo from their one-part
' calls, so the tests check how the builders combine parts rather than the machine's values. Each
' builder takes four flags, and each flag adds one part. The AesCipher builders join non-empty
' parts with a semicolon and space, while the SystemInfo ones concatenate them. Hash keys are
' pairs of MD5 bytes chained over the growing key.
Imports System.Security.Cryptography
Imports System.Text
Imports NUnit.Framework
Imports Configuration
Imports SystemIdentity

' Without WMI and the Windows DLLs every hardware value here comes from its fallback.
<TestFixture>
Public Class IdentityTests
    ' The parts that are not empty, joined with the separator.
    Private Shared Function Joined(ByVal separator As String, ByVal ParamArray parts As String()) As String
        ' Dropping empty parts keeps separators from doubling: the parts "a", "" and "b" give "a;
        ' b".
        Return String.Join(separator, Array.FindAll(parts, Function(part) part.Length > 0))
    End Function

    ' Two bytes of the MD5 of the text's UTF-16 bytes, in the default number format.
    Private Shared Function HashPair(ByVal text As String, ByVal first As Integer, ByVal second As Integer) As String
        Dim hash As Byte() = MD5.Create().ComputeHash(Encoding.Unicode.GetBytes(text))
        ' Byte.ToString has no padding, so each byte gives one to three digits; bytes 7 and 200
        ' give "7200".
        Return hash(first).ToString() & hash(second).ToString()
    End Function

    <Test>
    Public Sub CipherIdentifiersJoinTheirValuesAndHashKeysHashThem()
        Dim processor As String = AesCipher.BuildHardwareIdentifier(True, False, False, False)
        Dim baseBoard As String = AesCipher.BuildHardwareIdentifier(False, True, False, False)
        Dim composite As String = AesCipher.BuildHardwareIdentifier(False, False, True, False)
        Dim bios As String = AesCipher.BuildHardwareIdentifier(False, False, False, True)
        Assert.AreEqual(Joined("; ", processor, baseBoard, composite, bios), AesCipher.BuildHardwareIdentifier(True, True, True, True))
        ' The basic builder's first part differs from the processor part; its other three parts
        ' match those of BuildHardwareIdentifier.
        Dim fallback As String = AesCipher.BuildBasicHardwareIdentifier(True, False, False, False)
        Assert.AreEqual(Joined("; ", fallback, baseBoard, composite, bios), AesCipher.BuildBasicHardwareIdentifier(True, True, True, True))
        Dim productUuid As String = AesCipher.BuildExtendedHardwareIdentifier(False, True, False, False)
        Dim extended As String = AesCipher.BuildExtendedHardwareIdentifier(False, False, True, False)
        ' The extended builder's fourth part is the basic builder's first part; the Alt variant
        ' below puts its own fourth part there instead.
        Assert.AreEqual(Joined("; ", processor, productUuid, extended, fallback), AesCipher.BuildExtendedHardwareIdentifier(True, True, True, True))
        Dim motherboard As String = AesCipher.BuildExtendedHardwareIdentifierAlt(False, False, False, True)
        Assert.AreEqual(Joined("; ", processor, productUuid, extended, motherboard), AesCipher.BuildExtendedHardwareIdentifierAlt(True, True, True, True))

        Dim key As String = HashPair(processor, 3, 11) & HashPair(productUuid, 3, 11) & HashPair(extended, 3, 11)
        ' Each step hashes the key built so far, so the second append uses the key already
        ' lengthened by the first.
        key &= HashPair(key, 1, 9)
        key &= HashPair(key, 1, 9)
        Assert.AreEqual(key, AesCipher.ComputeHashKey(True, True, True, False))
        Assert.AreEqual(key, AesCipher.ColorConverter.MakeLicenseKeyDirect(True, True, True, False))
    End Sub

    <Test>
    Public Sub SystemInfoIdentifiersJoinTheirValuesAndTheHashedOneHashesThem()
        Dim hardwareId As String = SystemInfo.ComposeIdentifier(True, False, False, False)
        Dim parts As String() = {hardwareId, SystemInfo.ComposeIdentifier(False, True, False, False),
            SystemInfo.ComposeIdentifier(False, False, True, False), SystemInfo.ComposeIdentifier(False, False, False, True)}
        Assert.AreEqual(String.Concat(parts), SystemInfo.ComposeIdentifier(True, True, True, True))
        Dim boardSerial As String = SystemInfo.ComposeIdentifierV2(True, False, False, False)
        Dim volumeOrAdapter As String = SystemInfo.ComposeIdentifierV2(False, True, False, False)
        Dim processorDiskBoard As String = SystemInfo.ComposeIdentifierV2(False, False, True, False)
        ' ComposeIdentifierV2 ends with the first part of ComposeIdentifier, and V3 ends with its
        ' own fourth part instead.
        Assert.AreEqual(boardSerial & volumeOrAdapter & processorDiskBoard & hardwareId, SystemInfo.ComposeIdentifierV2(True, True, True, True))
        Dim diskModel As String = SystemInfo.ComposeIdentifierV3(False, False, False, True)
        Assert.AreEqual(boardSerial & volumeOrAdapter & processorDiskBoard & diskModel, SystemInfo.ComposeIdentifierV3(True, True, True, True))

        Dim key As String = HashPair(boardSerial, 3, 11)
        ' There are five rounds in all, with index pairs 3/11, 15/7, 2/14, then 1/9 twice. Each
        ' round after the first hashes the key so far, and the first hashes the board serial part.
        key &= HashPair(key, 15, 7)
        key &= HashPair(key, 2, 14)
        key &= HashPair(key, 1, 9)
        key &= HashPair(key, 1, 9)
        Assert.AreEqual(key, SystemInfo.ComposeHashedIdentifier(True, False, False, False))
    End Sub
End Class
