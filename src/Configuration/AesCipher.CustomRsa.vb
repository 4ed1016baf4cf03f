' Implements RSA over BigNumber values with its own key storage. Keys arrive through FromXmlString
' or ImportParameters and leave through ExportParameters. RawPublicTransform and
' RawPrivateTransform raise a key-sized block to e or d modulo n. The padding methods build PKCS
' #1 v1.5 blocks around these transforms: EncryptPkcs1 and DecryptPkcs1 use type 2 random padding,
' and PadSignature uses type 1 0xFF padding with a digest prefix before signing. GetHashKind maps
' a caller's hash OID string to a HashKind for signing and verifying, and _keyByteLength, set by
' the constructor, fixes the block size the transforms and padding use.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml

Namespace Configuration
Partial Friend NotInheritable Class AesCipher
    Partial Friend Class CustomRsa
        Inherits RSA
        Private Const VersionOne As Integer = 1
        Private Const VersionTwo As Integer = 2
        ''' <summary>
        ''' Copied into MD2, MD4 and MD5 signature blocks as an 18-byte prefix, with byte 13
        ''' overwritten by the HashKind value.
        ''' </summary>
        Private Shared _oidPrefixBytes As Byte()
        ''' <summary>
        ''' Copied into SHA1 signature blocks as a 15-byte prefix right before the 20-byte hash.
        ''' </summary>
        Private Shared _digestPrefixBytes As Byte()
        ''' <summary>
        ''' Block size in bytes: raw transform inputs must have this length, and their outputs are
        ''' passed through PadToLength with it.
        ''' </summary>
        Private _keyByteLength As Integer
        ''' <summary>
        ''' Key parts as modulus, public exponent, primes, CRT exponents, CRT coefficient and
        ''' private exponent; any part not loaded stays Nothing.
        ''' </summary>
        Private _modulus As BigNumber
        Private _publicExponent As BigNumber
        Private _primeP As BigNumber
        Private _primeQ As BigNumber
        Private _exponentDP As BigNumber
        Private _exponentDQ As BigNumber
        Private _crtCoefficient As BigNumber
        Private _privateExponent As BigNumber

        Public Sub New()
            ' The default of 128 bytes is a 1024-bit modulus.
            _keyByteLength = 128
        End Sub
        Public Sub New(ByVal keySize As Integer)
            ' keySize is in bits and is divided with integer division, so 2048 gives 256 bytes and
            ' 1001 gives 125.
            _keyByteLength = keySize \ 8
        End Sub
#Region "IRSAProvider members"
        ' -----------------------------------------------------------
        Public Overrides Sub FromXmlString(ByVal xmlString As String)
            Dim stringReader As New StringReader(xmlString)
            Dim reader As New XmlTextReader(stringReader)
            Dim elementName As String
            Dim nodeType As XmlNodeType
            ' All eight parts are cleared first, so a key read now keeps nothing from an earlier
            ' key.
            _privateExponent = Nothing
            _modulus = Nothing
            _publicExponent = Nothing
            _primeP = Nothing
            _primeQ = Nothing
            _exponentDP = Nothing
            _exponentDQ = Nothing
            _crtCoefficient = Nothing
            Do
                ' MoveToContent skips to the next content node; XmlNodeType.None means the input
                ' is used up and ends the loop.
                nodeType = reader.MoveToContent()
                Select Case nodeType
                    Case XmlNodeType.None
                        Exit Do
                    Case XmlNodeType.Element
                        elementName = reader.Name
                        ' Each element name is offered to ReadXmlNumber for the eight key parts in
                        ' turn; the first call that returns True moves the loop on.
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16212), _modulus) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16230), _publicExponent) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16250), _primeP) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16256), _primeQ) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16262), _exponentDP) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16270), _exponentDQ) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16278), _crtCoefficient) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16298), _privateExponent) Then Continue Do
                        ' An element matching none of the names has its text read and dropped.
                        reader.ReadString()
                    Case XmlNodeType.EndElement
                        reader.ReadEndElement()
                    Case Else
                        ' Any other node type stops parsing with ArgumentException, leaving the
                        ' parts read so far in place.
                        Throw New ArgumentException()
                End Select
            Loop
        End Sub
        Public Overrides Sub ImportParameters(ByVal parameters As RSAParameters)
            ' Fields are replaced only when Strings.Flag(436) returns True; otherwise the stored
            ' key is left untouched.
            If Strings.Flag(436) Then
                _modulus = New BigNumber(parameters.Modulus)
                _publicExponent = New BigNumber(parameters.Exponent)
                ' Private parts are optional: a public-only RSAParameters sets them to Nothing.
                _primeP = If(Not ReferenceEquals(parameters.P, Nothing), New BigNumber(parameters.P), Nothing)
                _primeQ = If(Not ReferenceEquals(parameters.Q, Nothing), New BigNumber(parameters.Q), Nothing)
                _exponentDP = If(Not ReferenceEquals(parameters.DP, Nothing), New BigNumber(parameters.DP), Nothing)
                _exponentDQ = If(Not ReferenceEquals(parameters.DQ, Nothing), New BigNumber(parameters.DQ), Nothing)
                _crtCoefficient = If(Not ReferenceEquals(parameters.InverseQ, Nothing), New BigNumber(parameters.InverseQ), Nothing)
                _privateExponent = If(Not ReferenceEquals(parameters.D, Nothing), New BigNumber(parameters.D), Nothing)
            End If
        End Sub
        ' -----------------------------------------------------------
        Public Overrides Function ExportParameters(ByVal includePrivateParameters As Boolean) As RSAParameters
            Dim parameters As New RSAParameters()
            ' The modulus and exponent are exported every time; the six private parts are added
            ' only when includePrivateParameters is True.
            parameters.Modulus = _modulus.GetBytes()
            parameters.Exponent = _publicExponent.GetBytes()
            If includePrivateParameters Then
                parameters.P = _primeP.GetBytes()
                parameters.Q = _primeQ.GetBytes()
                parameters.DP = _exponentDP.GetBytes()
                parameters.DQ = _exponentDQ.GetBytes()
                parameters.InverseQ = _crtCoefficient.GetBytes()
                parameters.D = _privateExponent.GetBytes()
            End If
            Return parameters
        End Function
        ' Encryption and verification of data blocks.
        ' Public key operation.
        ' -----------------------------------------------------------
        Public Function RawPublicTransform(ByVal data As Byte()) As Byte()
            ' The input must be exactly one block long, a modulus must be loaded, and the value
            ' must be below the modulus.
            If data.Length <> _keyByteLength Then Throw New ArgumentException(Strings.Decode(16304))
            If ReferenceEquals(_modulus, Nothing) Then Throw New ArgumentException(Strings.Decode(16376))
            Dim value = New BigNumber(data)
            If value >= _modulus Then Throw New ArgumentException(Strings.Decode(16402))
            ' Computes data^e mod n.
            value = value.ModPow(_publicExponent, _modulus)
            Dim result As Byte() = value.GetBytes()
            Dim padded As Byte() = PadToLength(result, _keyByteLength)
            Return padded
        End Function
        ' Decryption and signing of data blocks.
        ' Private key operation.
        ' -----------------------------------------------------------
        Public Function RawPrivateTransform(ByVal data As Byte()) As Byte()
            If data.Length <> _keyByteLength Then Throw New ArgumentException(Strings.Decode(16448))
            ' Needs the private exponent d; the prime and CRT fields are not used here, only d
            ' modulo n.
            If ReferenceEquals(_privateExponent, Nothing) Then Throw New ArgumentException(Strings.Decode(16520))
            Dim value = New BigNumber(data)
            If value >= _modulus Then Throw New ArgumentException(Strings.Decode(16562))
            value = value.ModPow(_privateExponent, _modulus)
            Dim result As Byte() = value.GetBytes()
            Dim padded As Byte() = PadToLength(result, _keyByteLength)
            Return padded
        End Function
        Public Function IsValidKeyPair() As Boolean
            ' The key pair passes only if p*q equals n and e shares no factor with (p-1)(q-1).
            Dim product As BigNumber = _primeP * _primeQ
            If product <> _modulus Then Return False
            Dim pMinusOne As BigNumber = _primeP - 1
            Dim qMinusOne As BigNumber = _primeQ - 1
            Dim phi As BigNumber = pMinusOne * qMinusOne
            ' For example p = 61 and q = 53 give n = 3233 and phi = 3120; e = 17 has gcd 1 and
            ' passes, while e = 3 divides 3120 and fails.
            Dim divisor As BigNumber = _publicExponent.Gcd(phi)
            If divisor <> 1UI Then Return False
            Return True
        End Function
#End Region
#Region "padding (needed for encryption)"
        ' PKCS #1 v1.5 (section 8.1)
        ' Pad(input) => 0x00 0x02 + padding (non-zero bytes) + 0x00 + input.
        ' input must be at most _keyByteLength - 11 bytes long.
        ' 
        Public Function EncryptPkcs1(ByVal data As Byte(), ByVal useOaep As Boolean) As Byte()
            Dim dataLength As Integer = 0, padLength As Integer = 0
            Dim block As Byte() = Nothing, padding As Byte() = Nothing
            Dim rng As RNGCryptoServiceProvider
            Dim index As Integer = 0
            If Not Strings.Flag(440) Then
                ' Setup runs only when Strings.Flag(440) returns False, and OAEP requests are
                ' refused with ArgumentException.
                If useOaep Then Throw New ArgumentException(Strings.Decode(16608))
                dataLength = data.Length
                ' Three bytes are reserved for the 0x00 0x02 header and the zero separator; at
                ' least 8 padding bytes are required.
                padLength = _keyByteLength - 3 - dataLength

                If padLength < 8 Then Throw New ArgumentException(Strings.Decode(16678))

                ' With a 128-byte key and 100 data bytes, padLength is 25: bytes 0 and 1 are 0x00
                ' 0x02, bytes 2 to 26 are padding, byte 27 is zero and bytes 28 to 127 hold the
                ' data. With 118 data bytes padLength would be 7, which throws.
                block = New Byte(_keyByteLength - 1) {}
                block(0) = 0
                block(1) = 2

                padding = New Byte(padLength - 1) {}
                rng = New RNGCryptoServiceProvider()
                rng.GetBytes(padding)
                index = 0
            End If

            ' A random zero byte becomes its index byte, and any index that is a multiple of 256
            ' is forced to 1, so no padding byte is zero: index 5 drawn as 0 becomes 5, and index
            ' 0 becomes 1 whatever was drawn.
            Do While index < padLength
                If padding(index) = 0 Then
                    padding(index) = CByte(index And &HFF)
                End If
                If CByte(index And &HFF) = 0 Then
                    padding(index) = 1
                End If
                index += 1
            Loop

            Array.Copy(padding, 0, block, 2, padLength)
            block(padLength + 2) = 0

            Array.Copy(data, 0, block, padLength + 3, dataLength)

            ' The padded block goes through the public-key transform, so the result is one full
            ' block.
            Dim encrypted As Byte() = RawPublicTransform(block)
            Return encrypted
        End Function
        ' -----------------------------------------------------------
        Public Function DecryptPkcs1(ByVal data As Byte(), ByVal useOaep As Boolean) As Byte()
            Dim block As Byte() = Nothing
            Dim blockLength As Integer = 0
            Dim position As Integer = 0
            If Not Strings.Flag(444) Then
                ' Runs only when Strings.Flag(444) returns False; the block from the private
                ' transform must start with 0x00 0x02.
                If useOaep Then Throw New ArgumentException(Strings.Decode(16710))
                block = RawPrivateTransform(data)
                If block(0) <> 0 OrElse block(1) <> 2 Then Throw New ArgumentException(Strings.Decode(16780))
                blockLength = block.Length
                position = 2
                ' The scan stops before the last byte, so a separator must sit at index
                ' blockLength - 2 or lower, which leaves at least one data byte.
                Do While position < blockLength - 1
                    '' skip past the padding up to the first 0x00 byte
                    If block(position) = 0 Then Exit Do
                    position += 1
                Loop
                If position >= blockLength - 1 Then Throw New ArgumentException(Strings.Decode(16830))
            End If
            '' start of real data is the next byte
            position += 1
            ' For a 128-byte block with its separator at index 10, data starts at index 11 and the
            ' result is 117 bytes long.
            Dim length As Integer = blockLength - position
            Dim result = New Byte(length - 1) {}
            Array.Copy(block, position, result, 0, length)
            Return result
        End Function
#End Region


#Region "signing (PKCS #1 v1.5)"
        ' parse the string to translate it into HashKind type.
        ' -----------------------------------------------------------
        Public Function GetHashKind(ByVal oid As String) As HashKind
            Dim kind As HashKind
            ' Compared case-insensitively against OIDs from CryptoConfig.MapNameToOID: the first
            ' match gives HashKind.MD5, the second HashKind.SHA1, and any other OID throws
            ' ArgumentException.
            If String.Compare(oid, CryptoConfig.MapNameToOID(Strings.Decode(16864)), True) = 0 Then
                kind = HashKind.MD5
            ElseIf String.Compare(oid, CryptoConfig.MapNameToOID(Strings.Decode(16874)), True) = 0 Then
                kind = HashKind.SHA1
            Else
                Throw New ArgumentException(Strings.Decode(16886))
            End If
            Return kind
        End Function


        Public Function SignWithHashName(ByVal hash As Byte(), ByVal hashOid As String) As Byte()
            ' Maps the OID and then pads and signs through PadSignature.
            Dim kind As HashKind = GetHashKind(hashOid)
            Return PadSignature(hash, kind)
        End Function


        ' Encode input data according to PKCS #1 document.
        ' v1.5 format with actual data encoded as follows:
        ' 0x00 . 0x01 . PAD . 0x00 . HashOIDBytes . HashedData
        ' Where PAD is set to 0xFF to pad out the entire case.
        ' -----------------------------------------------------------
        Public Function PadSignature(ByVal hash As Byte(), ByVal kind As HashKind) As Byte()
            Dim hashLength As Integer = 0, padLength As Integer = 0
            Dim block As Byte() = Nothing
            Dim index As Integer = 0
            ' Setup runs only when Strings.Flag(448) returns False. The hash length must fit its
            ' kind: MD2, MD4 and MD5 need 16 bytes, and SHA1 needs 20.
            If Not Strings.Flag(448) Then
                hashLength = hash.Length
                padLength = 0

                Select Case kind
                    Case HashKind.None
                        padLength = _keyByteLength - 3 - hashLength ' - bytes needed before the padding
                    Case HashKind.MD2, HashKind.MD4, HashKind.MD5
                        If hashLength <> 16 Then Throw New ArgumentException(Strings.Decode(16942))
                        ' 34 is the 18-byte prefix plus the 16-byte hash; with a 128-byte key
                        ' padLength is 91.
                        padLength = _keyByteLength - 3 - 34 ' - bytes needed before the padding
                    Case HashKind.SHA1
                        If hashLength <> 20 Then Throw New ArgumentException(Strings.Decode(17010))
                        ' 35 is the 15-byte prefix plus the 20-byte hash; with a 128-byte key
                        ' padLength is 90, the prefix starts at index 93 and the hash fills
                        ' indexes 108 to 127.
                        padLength = _keyByteLength - 3 - 35 '- bytes needed before the padding
                End Select

                ' Fewer than 8 padding bytes means the key is too small for this hash.
                If padLength < 8 Then Throw New ArgumentException(Strings.Decode(17080))

                block = New Byte(_keyByteLength - 1) {}
                block(0) = 0
                block(1) = 1
                index = 0
            End If

            ' add the actual padding 
            Do While index < padLength
                block(index + 2) = &HFF
                index += 1
            Loop

            ' now put in the zero byte delimiter after the pad bytes...
            block(padLength + 2) = 0

            ' and now for the final touch, write the data...
            Select Case kind
                Case HashKind.None
                    Array.Copy(hash, 0, block, padLength + 3, hashLength)
                Case HashKind.MD2, HashKind.MD4, HashKind.MD5
                    ' With a 128-byte key and MD5, the prefix fills indexes 94 to 111 and the
                    ' 16-byte hash fills indexes 112 to 127.
                    Array.Copy(_oidPrefixBytes, 0, block, padLength + 3, 18)
                    ' set the algorithm id inside the prefix
                    block(padLength + 3 + 13) = CByte(kind)
                    Array.Copy(hash, 0, block, padLength + 3 + 18, hashLength)
                Case HashKind.SHA1
                    Array.Copy(_digestPrefixBytes, 0, block, padLength + 3, 15)
                    Array.Copy(hash, 0, block, padLength + 3 + 15, hashLength)
            End Select

            ' Signing is the private-key transform of the padded block.
            Dim signature As Byte() = RawPrivateTransform(block)
            Return signature
        End Function


        ' Verify the input using PKCS #1 v1.5 encoding.
        Public Function VerifySignature(ByVal hash As Byte(), ByVal hashOid As String, ByVal signature As Byte()) As Boolean
            Dim kind As HashKind = GetHashKind(hashOid)
            ' Maps the OID as SignWithHashName does, then leaves the check to
            ' VerifyPaddedSignature.
            Dim isValid As Boolean = VerifyPaddedSignature(hash, signature, kind)
            Return isValid
        End Function


#End Region
    End Class
End Class
End Namespace
