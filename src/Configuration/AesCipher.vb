' Encrypts and decrypts files, text and byte arrays with Rijndael in CBC mode, and adds SHA-256
' hashing helpers and routines that build machine identifiers and hardware reports from WMI. Each
' cipher call turns the key and IV strings set in the constructor into byte arrays, one byte per
' character, and a Boolean flag picks the primary or the alternate pair. Other overloads take the
' key from the caller but still use one of the stored IV strings. The file helpers read or write a
' whole file and pass the bytes through a MemoryStream to EncryptStream or DecryptStream, so data
' written with one flag or key must be read back with the same one. The identifier builders join
' getter results in a fixed order, separated by "; ".
Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text

Namespace Configuration
Partial Friend NotInheritable Class AesCipher
    ''' <summary>
    ''' Key and IV text, picked by the useAlternate flag in the cipher methods; these empty
    ''' initializers are replaced in the constructor before any method can run.
    ''' </summary>
    Private _primaryKey As String = ""
    Private _alternateKey As String = ""
    Private _primaryIv As String = ""
    Private _alternateIv As String = ""

    Friend Sub CompleteShortKey()
        Dim key As String = ""
        If key.Length = 12 Then
            key += ""
        End If
    End Sub

    ''' <summary>
    ''' Stores the two key/IV text pairs. The cipher methods convert each character with
    ''' Convert.ToByte, which throws OverflowException for any character above 255, so replacement
    ''' strings must stay within that range.
    ''' </summary>
    Public Sub New()
        _primaryKey = "vnQQekEncnkXoPbi"
        _primaryIv = "ErwewewllenroEtgrq"
        _alternateKey = "vewwerSenrwwefEr"
        _alternateIv = "wrjeQvneQjeQnvPvre"
    End Sub

    ''' <summary>
    ''' Loads the whole file into memory, then encrypts it. A 20-byte file gives 32 bytes of output,
    ''' because the default PKCS7 padding rounds up to the next 16-byte block. An empty file
    ''' allocates New Byte(-1), a zero-length array, and still yields one 16-byte padding block.
    ''' </summary>
    Public Function ReadFileEncrypted(filePath As String, useAlternate As Boolean) As Byte()
        Dim input As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim data As Byte() = New Byte(input.Length - 1) {}
        input.Read(data, 0, data.Length)
        Dim buffer As New MemoryStream()
        buffer.Write(data, 0, data.Length)
        input.Close()

        ' The flag is passed straight through, so the result decrypts only with ReadFileDecrypted
        ' or DecryptStream called with the same flag.
        Return EncryptStream(buffer, useAlternate)
    End Function

    ''' <summary>
    ''' Always encrypts with the alternate pair, which LoadDecryptedText expects. The text is
    ''' encoded as UTF-16, so "abc" becomes 6 bytes and then 16 bytes of ciphertext.
    ''' </summary>
    Public Sub SaveEncryptedText(text As String, filePath As String)
        Dim data = Encoding.Unicode.GetBytes(text)
        Dim buffer As New MemoryStream()
        buffer.Write(data, 0, data.Length)
        Dim encrypted = EncryptStream(buffer, True)
        ' Creates any missing parent folders first so that opening the FileStream does not fail on
        ' a new path.
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        ' FileMode.Create truncates an existing file, so earlier contents are replaced, not
        ' appended to.
        Dim output As New FileStream(filePath, FileMode.Create, FileAccess.ReadWrite)
        'now write the encrypted bytes array into a write stream
        output.Write(encrypted, 0, encrypted.Length)
        output.Close()
    End Sub

    ''' <summary>
    ''' Reverses SaveEncryptedText: it uses the alternate pair and UTF-16 decoding. If the file was
    ''' written with another key or has been altered, the padding check in DecryptStream normally
    ''' throws CryptographicException instead of returning garbage text.
    ''' </summary>
    Public Function LoadDecryptedText(filePath As String) As String
        Dim input As New FileStream(filePath, FileMode.Open, FileAccess.Read)
        Dim data As Byte() = New Byte(input.Length - 1) {}
        input.Read(data, 0, data.Length)
        'close open file streams
        input.Close()
        Dim buffer As New MemoryStream()
        buffer.Write(data, 0, data.Length)
        Dim decrypted As Byte() = DecryptStream(buffer, True)
        Return Encoding.Unicode.GetString(decrypted, 0, decrypted.Length)
    End Function

    ''' <summary>
    ''' Encrypts the whole file with a caller-supplied key and the primary IV, through
    ''' EncryptWithKey. The key length must be one Rijndael accepts, or CreateEncryptor throws.
    ''' </summary>
    Public Function ReadFileEncryptedWithKey(filePath As String, key As Byte()) As Byte()
        Dim input As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim data As Byte() = New Byte(input.Length - 1) {}
        input.Read(data, 0, data.Length)
        input.Close()
        Return EncryptWithKey(data, key)
    End Function

    ''' <summary>
    ''' Builds the key and IV bytes from the chosen pair, runs the stream's full contents through an
    ''' encrypting CryptoStream and returns the ciphertext. ToArray reads the entire buffer whatever
    ''' its current position, so callers need not rewind after writing.
    ''' </summary>
    Public Function EncryptStream(source As MemoryStream, useAlternate As Boolean) As Byte()
        Dim stage As Integer = 0

        Try
            Dim keyText As String = _primaryKey
            Dim ivText As String = _primaryIv

            If useAlternate Then
                keyText = _alternateKey
                ivText = _alternateIv
            End If

            ' Each character becomes one byte, so a 16-character key string gives a 16-byte,
            ' 128-bit key.
            Dim keyBytes As Byte() = New Byte(keyText.Length - 1) {}
            For keyIndex As Integer = 0 To keyText.Length - 1
                keyBytes(keyIndex) = Convert.ToByte(keyText(keyIndex))
            Next
            Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
            For ivIndex As Integer = 0 To ivText.Length - 1
                ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
            Next

            Dim cipher As New RijndaelManaged()
            cipher.Mode = CipherMode.CBC
            Dim transform As ICryptoTransform = cipher.CreateEncryptor(keyBytes, ivBytes)
            'create output stream
            Dim output As New MemoryStream()
            Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
            Dim plain As Byte() = source.ToArray()
            'write the array into the stream
            writer.Write(plain, 0, plain.Length)
            'flush
            writer.FlushFinalBlock()
            ' Read only after FlushFinalBlock, which pads and emits the last block; reading
            ' earlier would drop up to 16 trailing bytes of ciphertext.
            Dim result As Byte() = output.ToArray()
            output.Close()
            writer.Close()
            Return result
        Catch ex As Exception
            ' The inner Try drops any failure of showing the dialog, such as having no UI, so the
            ' original exception still propagates.
            Try
                System.Windows.Forms.MessageBox.Show("Encryption math at " & stage.ToString() & " encFromFileE failed." & vbLf & ex.ToString())
            Catch
            End Try
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The parameters are ordered data, iv, key, but CreateEncryptor takes key then iv. Callers
    ''' must not swap the two arrays: a swapped pair of valid lengths encrypts silently with the
    ''' wrong values.
    ''' </summary>
    Public Function EncryptWithKeyAndIv(data As Byte(), iv As Byte(), key As Byte()) As Byte()
        Dim stage As Integer = 0

        Try
            Dim cipher As New RijndaelManaged()
            cipher.Mode = CipherMode.CBC
            Dim transform As ICryptoTransform = cipher.CreateEncryptor(key, iv)
            'create output stream
            Dim output As New MemoryStream()
            Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
            'write the array into the stream
            writer.Write(data, 0, data.Length)
            'flush
            writer.FlushFinalBlock()
            Dim result As Byte() = output.ToArray()
            output.Close()
            writer.Close()
            Return result
        Catch ex As Exception
            Try
                System.Windows.Forms.MessageBox.Show("Encryption math at " & stage.ToString() & " enc failed." & vbLf & ex.ToString())
            Catch
            End Try
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same key selection and error handling as EncryptStream, but it takes a byte array directly,
    ''' skipping the MemoryStream copy.
    ''' </summary>
    Public Function EncryptBytes(data As Byte(), useAlternate As Boolean) As Byte()
        Dim stage As Integer = 0

        Try
            Dim keyText As String = _primaryKey
            Dim ivText As String = _primaryIv

            If useAlternate Then
                keyText = _alternateKey
                ivText = _alternateIv
            End If

            Dim keyBytes As Byte() = New Byte(keyText.Length - 1) {}
            For keyIndex As Integer = 0 To keyText.Length - 1
                keyBytes(keyIndex) = Convert.ToByte(keyText(keyIndex))
            Next
            Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
            For ivIndex As Integer = 0 To ivText.Length - 1
                ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
            Next

            Dim cipher As New RijndaelManaged()
            cipher.Mode = CipherMode.CBC
            Dim transform As ICryptoTransform = cipher.CreateEncryptor(keyBytes, ivBytes)
            'create output stream
            Dim output As New MemoryStream()
            Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
            'write the array into the stream
            writer.Write(data, 0, data.Length)
            'flush
            writer.FlushFinalBlock()
            Dim result As Byte() = output.ToArray()
            output.Close()
            writer.Close()
            Return result
        Catch ex As Exception
            Try
                System.Windows.Forms.MessageBox.Show("Encryption math at " & stage.ToString() & " encFromFileE failed." & vbLf & ex.ToString())
            Catch
            End Try
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The key comes from the caller and only the IV is taken from the stored pair the flag
    ''' selects; it reverses with DecryptStreamWithKeyAndIv using the same key and flag.
    ''' </summary>
    Public Function EncryptStreamWithKeyAndIv(source As MemoryStream, key As Byte(), useAlternate As Boolean) As Byte()
        Dim stage As Integer = 0

        Try
            Dim ivText As String = _primaryIv
            If useAlternate Then
                ivText = _alternateIv
            End If

            Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
            For ivIndex As Integer = 0 To ivText.Length - 1
                ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
            Next

            Dim cipher As New RijndaelManaged()
            cipher.Mode = CipherMode.CBC
            Dim transform As ICryptoTransform = cipher.CreateEncryptor(key, ivBytes)
            'create output stream
            Dim output As New MemoryStream()
            Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
            Dim plain As Byte() = source.ToArray()
            'write the array into the stream
            writer.Write(plain, 0, plain.Length)
            'flush
            writer.FlushFinalBlock()
            Dim result As Byte() = output.ToArray()
            output.Close()
            writer.Close()
            Return result
        Catch ex As Exception
            Try
                System.Windows.Forms.MessageBox.Show("Encryption math at " & stage.ToString() & " enc failed." & vbLf & ex.ToString())
            Catch
            End Try
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Decrypting counterpart of ReadFileEncrypted; the flag must match the one used when the file
    ''' was encrypted.
    ''' </summary>
    Public Function ReadFileDecrypted(filePath As String, useAlternate As Boolean) As Byte()
        'read encrypted value from the file into an array
        Dim input As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim data As Byte() = New Byte(input.Length - 1) {}
        input.Read(data, 0, data.Length)
        Dim buffer As New MemoryStream()
        buffer.Write(data, 0, data.Length)
        input.Close()

        Return DecryptStream(buffer, useAlternate)
    End Function

    ''' <summary>
    ''' Mirrors EncryptStream with a decryptor. It has no Try block, so bad padding or a wrong key
    ''' surfaces as CryptographicException from FlushFinalBlock, with no dialog.
    ''' </summary>
    Public Function DecryptStream(source As MemoryStream, useAlternate As Boolean) As Byte()
        Dim keyText As String = _primaryKey
        Dim ivText As String = _primaryIv

        If useAlternate Then
            keyText = _alternateKey
            ivText = _alternateIv
        End If

        Dim keyBytes As Byte() = New Byte(keyText.Length - 1) {}
        For keyIndex As Integer = 0 To keyText.Length - 1
            keyBytes(keyIndex) = Convert.ToByte(keyText(keyIndex))
        Next
        Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
        For ivIndex As Integer = 0 To ivText.Length - 1
            ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
        Next

        Dim cipher As New RijndaelManaged()
        cipher.Mode = CipherMode.CBC
        Dim transform As ICryptoTransform = cipher.CreateDecryptor(keyBytes, ivBytes)
        Dim output As New MemoryStream()
        Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
        Dim encrypted As Byte() = source.ToArray()
        writer.Write(encrypted, 0, encrypted.Length)
        'flush
        writer.FlushFinalBlock()
        Dim result As Byte() = output.ToArray()
        output.Close()
        writer.Close()
        Return result
    End Function

    ''' <summary>
    ''' Inverse of EncryptStreamWithKeyAndIv: a caller key plus the stored IV the flag picks.
    ''' </summary>
    Public Function DecryptStreamWithKeyAndIv(source As MemoryStream, key As Byte(), useAlternate As Boolean) As Byte()
        Dim ivText As String = _primaryIv
        If useAlternate Then
            ivText = _alternateIv
        End If

        Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
        For ivIndex As Integer = 0 To ivText.Length - 1
            ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
        Next

        Dim cipher As New RijndaelManaged()
        cipher.Mode = CipherMode.CBC
        Dim transform As ICryptoTransform = cipher.CreateDecryptor(key, ivBytes)
        Dim output As New MemoryStream()
        Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
        Dim encrypted As Byte() = source.ToArray()
        writer.Write(encrypted, 0, encrypted.Length)
        'flush
        writer.FlushFinalBlock()
        Dim result As Byte() = output.ToArray()
        output.Close()
        writer.Close()
        Return result
    End Function

    ''' <summary>
    ''' Always uses the primary IV; ReadFileEncryptedWithKey relies on it, and DecryptStreamWithKey
    ''' is its inverse.
    ''' </summary>
    Public Function EncryptWithKey(data As Byte(), key As Byte()) As Byte()
        Dim ivText As String = _primaryIv
        Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
        For ivIndex As Integer = 0 To ivText.Length - 1
            ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
        Next

        Dim cipher As New RijndaelManaged()
        cipher.Mode = CipherMode.CBC
        Dim transform As ICryptoTransform = cipher.CreateEncryptor(key, ivBytes)
        'create output stream
        Dim output As New MemoryStream()
        Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
        'write the array into the stream
        writer.Write(data, 0, data.Length)
        'flush
        writer.FlushFinalBlock()
        Dim result As Byte() = output.ToArray()
        output.Close()
        writer.Close()
        Return result
    End Function

    ''' <summary>
    ''' Decrypts data produced by EncryptWithKey, pairing the given key with the primary IV.
    ''' </summary>
    Public Function DecryptStreamWithKey(source As MemoryStream, key As Byte()) As Byte()
        Dim ivText As String = _primaryIv
        Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
        For ivIndex As Integer = 0 To ivText.Length - 1
            ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
        Next

        Dim cipher As New RijndaelManaged()
        cipher.Mode = CipherMode.CBC
        Dim transform As ICryptoTransform = cipher.CreateDecryptor(key, ivBytes)
        'create output stream
        Dim output As New MemoryStream()
        Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
        Dim encrypted As Byte() = source.ToArray()
        'write the array into the stream
        writer.Write(encrypted, 0, encrypted.Length)
        'flush
        writer.FlushFinalBlock()
        Dim result As Byte() = output.ToArray()
        output.Close()
        writer.Close()
        Return result
    End Function

    ''' <summary>
    ''' Like DecryptStream, but any failure, whether a key conversion error, wrong key or bad
    ''' padding, is swallowed and Nothing is returned, so callers must test for Nothing.
    ''' </summary>
    Public Function DecryptToStream(source As MemoryStream, useAlternate As Boolean) As MemoryStream
        Try
            Dim keyText As String = _primaryKey
            Dim ivText As String = _primaryIv

            If useAlternate Then
                keyText = _alternateKey
                ivText = _alternateIv
            End If

            Dim keyBytes As Byte() = New Byte(keyText.Length - 1) {}
            For keyIndex As Integer = 0 To keyText.Length - 1
                keyBytes(keyIndex) = Convert.ToByte(keyText(keyIndex))
            Next
            Dim ivBytes As Byte() = New Byte(ivText.Length - 1) {}
            For ivIndex As Integer = 0 To ivText.Length - 1
                ivBytes(ivIndex) = Convert.ToByte(ivText(ivIndex))
            Next

            Dim cipher As New RijndaelManaged()
            cipher.Mode = CipherMode.CBC
            Dim transform As ICryptoTransform = cipher.CreateDecryptor(keyBytes, ivBytes)
            Dim output As New MemoryStream()
            Dim writer As New CryptoStream(output, transform, CryptoStreamMode.Write)
            Dim encrypted As Byte() = source.ToArray()
            writer.Write(encrypted, 0, encrypted.Length)
            'flush
            writer.FlushFinalBlock()
            output.Close()
            writer.Close()
            ' MemoryStream.ToArray still works after Close, so the plaintext is copied into a
            ' fresh, readable stream positioned at zero.
            Return New MemoryStream(output.ToArray())
        Catch
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a report with one section each for processor details, CPU ID and disk partition,
    ''' taking only the first WMI instance of each because of Exit For. A property with no value is
    ''' stored as an empty string, so every section always has the same keys.
    ''' </summary>
    Public Function CollectSystemInfoReport() As Byte()
        Dim report As New ConfigSource()
        Dim query As New ManagementClass("Win32_processor")
        Dim instances As ManagementObjectCollection = query.GetInstances()

        For Each item As ManagementObject In instances
            Dim section As New ReportSection("Win32_processor")

            If item.Properties("Name").Value IsNot Nothing Then
                section.AddValue("Name", item.Properties("Name").Value.ToString(), "")
            Else
                section.AddValue("Name", "", "")
            End If

            If item.Properties("Description").Value IsNot Nothing Then
                section.AddValue("Description", item.Properties("Description").Value.ToString(), "")
            Else
                section.AddValue("Description", "", "")
            End If

            If item.Properties("ProcessorId").Value IsNot Nothing Then
                section.AddValue("Processor ID", item.Properties("ProcessorId").Value.ToString(), "")
            Else
                section.AddValue("Processor ID", "", "")
            End If

            report.Sections().Add(section)
            Exit For
        Next

        ' Queries the processor class again, since WMI class names ignore case, to add a separate
        ' section holding only the processor ID.
        query = New ManagementClass("Win32_Processor")
        instances = query.GetInstances()

        For Each item As ManagementObject In instances
            Dim section As New ReportSection("CPU Info")

            If item.Properties("ProcessorId").Value IsNot Nothing Then
                section.AddValue("CPU ID", item.Properties("ProcessorId").Value.ToString(), "")
            Else
                section.AddValue("CPU ID", "", "")
            End If

            report.Sections().Add(section)
            Exit For
        Next

        query = New ManagementClass("Win32_DiskPartition")
        instances = query.GetInstances()

        For Each item As ManagementObject In instances
            Dim section As New ReportSection("Win32_DiskPartition")

            If item.Properties("Size").Value IsNot Nothing Then
                section.AddValue("Size", item.Properties("Size").Value.ToString(), "")
            Else
                section.AddValue("Size", "", "")
            End If

            If item.Properties("Description").Value IsNot Nothing Then
                section.AddValue("Description", item.Properties("Description").Value.ToString(), "")
            Else
                section.AddValue("Description", "", "")
            End If

            If item.Properties("DiskIndex").Value IsNot Nothing Then
                ' The value stored under the "Disk Serial No." label is the partition's DiskIndex
                ' property.
                section.AddValue("Disk Serial No.", item.Properties("DiskIndex").Value.ToString(), "")
            Else
                section.AddValue("Disk Serial No.", "", "")
            End If

            report.Sections().Add(section)
            Exit For
        Next

        ' The report is saved through a StreamWriter into an in-memory buffer, and the buffer's
        ' bytes are returned unencrypted.
        Dim buffer As New MemoryStream()
        Dim writer As New StreamWriter(buffer)
        report.Save(writer)
        Return buffer.ToArray()
    End Function

    ''' <summary>
    ''' Hashes the UTF-16 bytes of the text, so the digest differs from one over UTF-8 for the same
    ''' string. The 32-byte hash is then turned into a string by EncodeBytes.
    ''' </summary>
    Public Shared Function ComputeSha256Hex(text As String) As String
        Dim data = Encoding.Unicode.GetBytes(text)
        Dim hasher As HashAlgorithm = SHA256.Create()
        Dim hash As Byte() = hasher.ComputeHash(data)
        Return EncodeBytes(hash)
    End Function

    ''' <summary>
    ''' Same UTF-16 input as ComputeSha256Hex, but it returns the raw 32-byte digest.
    ''' </summary>
    Public Shared Function ComputeSha256Bytes(text As String) As Byte()
        Dim data = Encoding.Unicode.GetBytes(text)
        Dim hasher As HashAlgorithm = SHA256.Create()
        Return hasher.ComputeHash(data)
    End Function

    Public Shared Function ComputeReversedSha256(text As String) As Byte()
        Dim data = Encoding.Unicode.GetBytes(text)
        ' Reverses the encoded bytes, not the characters: "ab" encodes as 61 00 62 00 and reverses
        ' to 00 62 00 61, which is "ba" in big-endian UTF-16.
        Array.Reverse(data)
        Dim hasher As HashAlgorithm = SHA256.Create()
        Return hasher.ComputeHash(data)
    End Function

    ''' <summary>
    ''' Base64 of a 32-byte digest is always 44 characters, including one trailing "=".
    ''' </summary>
    Public Shared Function ComputeSha256Base64(text As String) As String
        Dim data = Encoding.Unicode.GetBytes(text)
        Dim hasher As HashAlgorithm = SHA256.Create()
        Dim hash As Byte() = hasher.ComputeHash(data)
        Return Convert.ToBase64String(hash)
    End Function

    ''' <summary>
    ''' Shared, so it builds its report through CollectDeviceInfo rather than the instance
    ''' CollectSystemInfoReport. It writes the serialized bytes unencrypted, replacing any existing
    ''' file.
    ''' </summary>
    Public Shared Sub SaveSystemInfoReport(filePath As String)
        Dim info As ConfigSource = CollectDeviceInfo()
        Dim data As Byte() = ProfileState.SerializeDocument(info)
        Dim output As New FileStream(filePath, FileMode.Create, FileAccess.ReadWrite)
        output.Write(data, 0, data.Length)
        output.Close()
    End Sub

    ''' <summary>
    ''' Joins the selected parts in a fixed order, adding "; " only when something is already
    ''' present. Processor "P" and BIOS "B" give "P; B". If an included getter returns an empty
    ''' string mid-way, separators still appear: "P", "" and "B" give "P; ; B". The same flags and
    ''' order must be used each time for the result to match.
    ''' </summary>
    Friend Shared Function BuildHardwareIdentifier(includeProcessor As Boolean, includeBaseBoard As Boolean, includeComposite As Boolean, includeBios As Boolean) As String
        Dim result = ""
        If includeProcessor Then result = GetProcessorId()

        If includeBaseBoard Then
            If result.Length > 0 Then result += "; "
            result += GetBaseBoardSerial()
        End If

        If includeComposite Then
            If result.Length > 0 Then result += "; "
            result += GetCompositeId()
        End If

        If includeBios Then
            If result.Length > 0 Then result += "; "
            result += GetBiosSerial()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same joining rule as BuildHardwareIdentifier, but the first part comes from GetFallbackId
    ''' instead of the processor ID.
    ''' </summary>
    Friend Shared Function BuildBasicHardwareIdentifier(includeFallback As Boolean, includeBaseBoard As Boolean, includeComposite As Boolean, includeBios As Boolean) As String
        Dim result = ""
        If includeFallback Then result = GetFallbackId()

        If includeBaseBoard Then
            If result.Length > 0 Then result += "; "
            result += GetBaseBoardSerial()
        End If

        If includeComposite Then
            If result.Length > 0 Then result += "; "
            result += GetCompositeId()
        End If

        If includeBios Then
            If result.Length > 0 Then result += "; "
            result += GetBiosSerial()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same joining rule, combining processor ID, product UUID, extended ID and fallback ID in that
    ''' order.
    ''' </summary>
    Friend Shared Function BuildExtendedHardwareIdentifier(includeProcessor As Boolean, includeProductUuid As Boolean, includeExtended As Boolean, includeFallback As Boolean) As String
        Dim result = ""
        If includeProcessor Then result = GetProcessorId()

        If includeProductUuid Then
            If result.Length > 0 Then result += "; "
            result += GetProductUuid()
        End If

        If includeExtended Then
            If result.Length > 0 Then result += "; "
            result += GetExtendedId()
        End If

        If includeFallback Then
            If result.Length > 0 Then result += "; "
            result += GetFallbackId()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Differs from BuildExtendedHardwareIdentifier only in its last part, which comes from
    ''' GetMotherboardId instead of GetFallbackId.
    ''' </summary>
    Friend Shared Function BuildExtendedHardwareIdentifierAlt(includeProcessor As Boolean, includeProductUuid As Boolean, includeExtended As Boolean, includeMotherboard As Boolean) As String
        Dim result = ""
        If includeProcessor Then result = GetProcessorId()

        If includeProductUuid Then
            If result.Length > 0 Then result += "; "
            result += GetProductUuid()
        End If

        If includeExtended Then
            If result.Length > 0 Then result += "; "
            result += GetExtendedId()
        End If

        If includeMotherboard Then
            If result.Length > 0 Then result += "; "
            result += GetMotherboardId()
        End If
        Return result
    End Function
End Class
End Namespace
