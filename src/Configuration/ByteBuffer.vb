' Keeps a byte key and an RSA key held in a CustomRsa, and moves both to and from the one-line
' text "base64 key bytes|RSA XML". ParseKey reads that line from a string and LoadFromFile from a
' file, while SaveToFile and ToString write it. A 32-byte key file, or key text of 32 or 96
' characters, is taken as a bare key. On bad input ParseKey falls back to a random 32-byte key,
' and several other members swallow exceptions and return an empty or false result.
Imports System.IO
Imports System.Security.Cryptography

Namespace Configuration
    Partial Friend NotInheritable Class AesCipher
        Friend NotInheritable Class ByteBuffer

            Private _rsaProvider As CustomRsa
            Private _keyBytes As Byte()
            Private _keyXml As String
            ''' <summary>
            ''' Set True by a 32-byte key file or 96-character key text, and set False by the other
            ''' load paths; the 32-character text branch leaves it as it was.
            ''' </summary>
            Private _usesLegacyFormat As Boolean

            ''' <summary>
            ''' If the random generator cannot be created, the key stays an empty array and no
            ''' provider is set until GetRsaProvider makes one.
            ''' </summary>
            Public Sub New()
                Me._keyBytes = New Byte() {}
                Me._keyXml = ""
                Try
                    Dim rNGCryptoServiceProvider As RNGCryptoServiceProvider = New RNGCryptoServiceProvider()
                    Me._keyBytes = New Byte(31) {}
                    rNGCryptoServiceProvider.GetBytes(Me._keyBytes)
                    Me._rsaProvider = New CustomRsa()
                    Me._usesLegacyFormat = False
                Catch
                End Try
            End Sub

            Friend Sub LoadFromFile(ByVal path As String)
                Dim stream As Stream = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim binaryReader As BinaryReader = New BinaryReader(stream)
                Dim readRawKey As Boolean = False
                ' Only the length decides the format, so any 32-byte file, even a text one, is
                ' read as a raw key, and the RSA part is left untouched.
                If binaryReader.BaseStream.Length = 32L Then
                    Me.SetKeyBytes(binaryReader.ReadBytes(CInt(binaryReader.BaseStream.Length)))
                    readRawKey = True
                    Me._usesLegacyFormat = True
                End If
                binaryReader.Close()
                stream.Close()
                If readRawKey = False Then
                    Using streamReader As StreamReader = New StreamReader(path)
                        Dim text As String = streamReader.ReadLine()
                        ' Part 0 is base64 key bytes and part 1 is RSA XML. Both are read before
                        ' any field changes, so a line without "|", or with bad base64 or XML,
                        ' throws to the caller and leaves the buffer as it was.
                        Dim array As String() = text.Split("|"c)
                        Dim keyBytes As Byte() = Convert.FromBase64String(array(0))
                        Dim rsaProvider As New CustomRsa()
                        rsaProvider.FromXmlString(array(1))
                        Me._usesLegacyFormat = False
                        Me._keyBytes = keyBytes
                        Me._keyXml = array(1)
                        Me._rsaProvider = rsaProvider
                        ' XML whose length equals the public-only export is kept as given;
                        ' otherwise it is replaced by the provider's export with its private
                        ' parts.
                        If Me._keyXml.Length <> Me.GetRsaProvider().ToXmlString(False).Length Then
                            Me._keyXml = Me.GetRsaProvider().ToXmlString(True)
                        End If
                    End Using
                End If
            End Sub

            ''' <summary>
            ''' Example: a 32-character base64 text reaches the per-character branch, and a
            ''' 96-character one the decimal-triple branch, before the base64 branch is tried.
            ''' </summary>
            Friend Sub ParseKey(ByVal keyText As String)
                Try
                    keyText = keyText.Trim()
                    Try
                        If keyText = String.Empty OrElse keyText.Length = 0 Then
                            Dim rNGCryptoServiceProvider As RNGCryptoServiceProvider = New RNGCryptoServiceProvider()
                            Me._keyBytes = New Byte(31) {}
                            rNGCryptoServiceProvider.GetBytes(Me._keyBytes)
                            Me._rsaProvider = New CustomRsa()
                            Me._usesLegacyFormat = False
                        ElseIf keyText.Length = 32 Then
                            Me._keyBytes = New Byte(31) {}
                            For i As Integer = 0 To 31
                                ' Only the low 8 bits of each UTF-16 code unit are kept, so U+0141
                                ' becomes &H41.
                                Me._keyBytes(i) = CByte(AscW(keyText.ToCharArray()(i)) And &HFF)
                            Next
                        ElseIf keyText.Length = 96 Then
                            Me._keyBytes = New Byte(31) {}
                            For i As Integer = 0 To 31
                                ' Each three-character group is one decimal byte, so "255000128…"
                                ' gives 255, 0, 128; a group that is not a valid byte value throws
                                ' into the Catch below.
                                Me._keyBytes(i) = Convert.ToByte(keyText.Substring(i * 3, 3))
                            Next
                            Me._usesLegacyFormat = True
                        Else
                            Me._usesLegacyFormat = False
                            Dim array As String() = keyText.Split("|"c)
                            Me._keyBytes = Convert.FromBase64String(array(0))
                            ' Serialize's fallback gives the key bytes alone, with no "|" and no RSA
                            ' XML, so the RSA part is then left as it was.
                            If array.Length > 1 Then
                                Me._keyXml = array(1)
                                Me._rsaProvider = New CustomRsa()
                                Me.GetRsaProvider().FromXmlString(Me._keyXml)
                                If Me._keyXml.Length <> Me.GetRsaProvider().ToXmlString(False).Length Then
                                    Me._keyXml = Me.GetRsaProvider().ToXmlString(True)
                                End If
                            End If
                        End If
                    Catch
                        ' Invalid input leaves a fresh random key and a new provider loaded from
                        ' the current _keyXml. If that load throws, the outer Catch swallows the
                        ' error, with the new key and provider already set.
                        Dim rNGCryptoServiceProvider As RNGCryptoServiceProvider = New RNGCryptoServiceProvider()
                        Me._keyBytes = New Byte(31) {}
                        rNGCryptoServiceProvider.GetBytes(Me._keyBytes)
                        Me._rsaProvider = New CustomRsa()
                        Me.GetRsaProvider().FromXmlString(Me._keyXml)
                        Me._usesLegacyFormat = False
                    End Try
                Catch
                End Try
            End Sub

            ''' <summary>
            ''' With a 32-byte key the line is at least 45 characters, so LoadFromFile reads it back
            ''' through its text branch; write errors are swallowed.
            ''' </summary>
            Friend Sub SaveToFile(ByVal path As String)
                Try
                    Using streamWriter As StreamWriter = New StreamWriter(path)
                        streamWriter.Write(Convert.ToBase64String(Me._keyBytes) & "|" & Me._keyXml)
                    End Using
                Catch
                End Try
            End Sub

            Public Overrides Function ToString() As String
                Return Convert.ToBase64String(Me._keyBytes) & "|" & Me._keyXml
            End Function

            ''' <summary>
            ''' Exports only the public RSA part, unlike ToString, which writes the stored _keyXml.
            ''' The fallback returns 44 base64 characters for 32 key bytes with no "|", so ParseKey
            ''' takes its final branch for it and keeps those key bytes.
            ''' </summary>
            Public Function Serialize() As String
                Try
                    Return Convert.ToBase64String(Me._keyBytes) & "|" & Me.GetRsaProvider().ToXmlString(False)
                Catch
                    Return Convert.ToBase64String(Me._keyBytes)
                End Try
            End Function

            ''' <summary>
            ''' Returns the stored array itself, so changes a caller makes to it change this
            ''' buffer's key.
            ''' </summary>
            Public Function GetKeyBytes() As Byte()
                Return Me._keyBytes
            End Function

            Public Sub SetKeyBytes(ByVal value As Byte())
                Me._keyBytes = value
            End Sub

            Public Function GetUsesLegacyFormat() As Boolean
                Return Me._usesLegacyFormat
            End Function

            Public Sub SetUsesLegacyFormat(ByVal value As Boolean)
                Me._usesLegacyFormat = value
            End Sub

            ' Reads the whole file; returns an empty array if it cannot be read.
            Private Shared Function ReadFileBytes(ByVal path As String) As Byte()
                Try
                    Dim array As Byte() = Nothing
                    Dim fileStream As FileStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Try
                        array = New Byte(fileStream.Length - 1) {}
                        fileStream.Read(array, 0, array.Length)
                    Finally
                        fileStream.Close()
                    End Try
                    Return array
                Catch
                    Return New Byte(-1) {}
                End Try
            End Function

            ''' <summary>
            ''' If pk is null, the exception is raised and swallowed inside the Try, which leaves an
            ''' empty key and no provider.
            ''' </summary>
            Public Sub New(ByVal pk As CustomRsa)
                Me._keyBytes = New Byte(-1) {}
                Me._keyXml = ""
                Try
                    If pk Is Nothing Then
                        Throw New ArgumentNullException(Strings.GetString(17576))
                    End If
                    Me.SetRsaProvider(pk)
                    Me._usesLegacyFormat = False
                Catch
                End Try
            End Sub

            ''' <summary>
            ''' Creates a CustomRsa when none is set, so a buffer whose constructor set no provider
            ''' still gets one here.
            ''' </summary>
            Public Function GetRsaProvider() As CustomRsa
                Try
                    If Me._rsaProvider Is Nothing Then
                        Me._rsaProvider = New CustomRsa()
                    End If
                Catch
                End Try
                Return Me._rsaProvider
            End Function

            Public Sub SetRsaProvider(ByVal value As CustomRsa)
                Me._rsaProvider = value
            End Sub

            ''' <summary>
            ''' Any exception yields an empty array, so callers must treat a zero-length signature
            ''' as a failure.
            ''' </summary>
            Friend Shared Function ComputeHash(ByVal rsa As CustomRsa, ByVal data As Byte()) As Byte()
                Try
                    Return rsa.SignData(data, HashAlgorithm.Create(Strings.GetString(17586)))
                Catch
                    Return New Byte(-1) {}
                End Try
            End Function

            ''' <summary>
            ''' Any exception, for example from the hash name or the signature, returns False, the
            ''' same result as a signature that does not match.
            ''' </summary>
            Friend Shared Function VerifyHash(ByVal rsa As CustomRsa, ByVal data As Byte(), ByVal signature As Byte()) As Boolean
                Try
                    Return rsa.VerifyData(data, HashAlgorithm.Create(Strings.GetString(17596)), signature)
                Catch
                    Return False
                End Try
            End Function
        End Class
    End Class
End Namespace
