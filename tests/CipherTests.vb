' Checks AesCipher's encryption and hashing against values each test works out itself: file and
' text round trips, base64 text under a caller's key, and SHA-256 over UTF-16 bytes. SetUp gives
' each test its own random folder under the temp path, and TearDown removes it with everything
' written there, so tests share no files.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports NUnit.Framework
Imports Configuration

<TestFixture>
Public Class CipherTests
    Private _folder As String

    <SetUp>
    Public Sub CreateFolder()
        _folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(_folder)
    End Sub

    <TearDown>
    Public Sub DeleteFolder()
        Directory.Delete(_folder, True)
    End Sub

    <Test>
    Public Sub EncryptedTextFileReadsBackWithTheAlternateKey()
        Dim text As String = "Plain text that must not be stored in the file."
        ' The saved subfolder is never created by the test, so the write only succeeds if
        ' SaveEncryptedText makes missing folders itself.
        Dim filePath As String = Path.Combine(_folder, "saved", "text.bin")
        Dim cipher As New AesCipher()
        cipher.SaveEncryptedText(text, filePath)
        Dim stored As Byte() = File.ReadAllBytes(filePath)
        Assert.Greater(stored.Length, 16)
        ' A result of -1 shows the text's opening word is absent from the stored bytes when they
        ' are read as UTF-16.
        Assert.AreEqual(-1, Encoding.Unicode.GetString(stored).IndexOf("Plain"))
        Assert.AreEqual(text, cipher.LoadDecryptedText(filePath))
    End Sub

    <Test>
    Public Sub FileBytesRoundTripWithThePrimaryKey()
        Dim original As Byte() = New Byte(99) {}
        For index As Integer = 0 To original.Length - 1
            ' Index times 7, wrapped to a byte: index 37 gives 259 Mod 256 = 3, so the values are
            ' not a simple count.
            original(index) = CByte(index * 7 Mod 256)
        Next
        Dim plainPath As String = Path.Combine(_folder, "plain.bin")
        Dim encryptedPath As String = Path.Combine(_folder, "encrypted.bin")
        File.WriteAllBytes(plainPath, original)
        Dim cipher As New AesCipher()
        Dim encrypted As Byte() = cipher.ReadFileEncrypted(plainPath, False)
        ' 112 is 100 rounded up to seven 16-byte AES blocks, so the result holds the padded
        ' ciphertext and no extra header bytes.
        Assert.AreEqual(112, encrypted.Length)
        File.WriteAllBytes(encryptedPath, encrypted)
        Assert.AreEqual(original, cipher.ReadFileDecrypted(encryptedPath, False))
        Dim decrypted As MemoryStream = cipher.DecryptToStream(New MemoryStream(encrypted), False)
        Dim readBack As Byte() = New Byte(original.Length - 1) {}
        ' Read can only return the full 100 bytes if the returned stream is positioned at its
        ' start.
        Assert.AreEqual(original.Length, decrypted.Read(readBack, 0, readBack.Length))
        Assert.AreEqual(original, readBack)
        ' A file that was never encrypted must fail, not decrypt to a one-byte array.
        Assert.Throws(Of CryptographicException)(Sub() cipher.ReadFileDecrypted(plainPath, False))
    End Sub

    <Test>
    Public Sub Base64TextNeedsTheSameKey()
        ' Sixteen ASCII characters make a 16-byte key, an AES-128 size; the five-byte key below
        ' matches none of the AES sizes of 16, 24 or 32 bytes.
        Dim key As Byte() = Encoding.ASCII.GetBytes("0123456789abcdef")
        Dim encoded As String = AesCipher.EncryptToBase64("caller's text", key)
        Assert.AreNotEqual("caller's text", Encoding.ASCII.GetString(Convert.FromBase64String(encoded)))
        Assert.AreEqual("caller's text", AesCipher.DecryptFromBase64(encoded, key))
        Assert.Throws(Of CryptographicException)(Sub() AesCipher.DecryptFromBase64(encoded, Encoding.ASCII.GetBytes("fedcba9876543210")))
        ' A key of a size AES does not take must fail, not encrypt to a one-byte array.
        Assert.Catch(Sub() AesCipher.EncryptToBase64("caller's text", New Byte(4) {}))
    End Sub

    <Test>
    Public Sub Sha256HelpersHashTheTextsUtf16Bytes()
        Dim expected As Byte() = SHA256.Create().ComputeHash(Encoding.Unicode.GetBytes("hash me"))
        Assert.AreEqual(expected, AesCipher.ComputeSha256Bytes("hash me"))
        Assert.AreEqual(Convert.ToBase64String(expected), AesCipher.ComputeSha256Base64("hash me"))
        Dim reversed As Byte() = Encoding.Unicode.GetBytes("hash me")
        Array.Reverse(reversed)
        ' Reversing the byte array, not the string, also swaps the two bytes inside each UTF-16
        ' character.
        Assert.AreEqual(SHA256.Create().ComputeHash(reversed), AesCipher.ComputeReversedSha256("hash me"))
    End Sub
End Class
