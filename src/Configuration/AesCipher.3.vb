Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml

Namespace Configuration
Partial Friend NotInheritable Class AesCipher
    Partial Friend Class ColorConverter
#Region "public methods"
        Friend Shared _cachedGroupKey As String = ""
        Friend Shared _groupKeyLoaded As Boolean = True
        Friend Shared _isEnabledSecondary As Boolean = True
        Friend Shared _isEnabledTertiary As Boolean = True
        Friend Shared _isDisabledFlag As Boolean = False
        '-----------------------------
        Friend Shared Function MakeLicenseKey(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
            If Not Strings.Flag(412) Then
                key = BuildBasicHardwareIdentifier(useFirst, useSecond, useThird, useFourth)
                hash = ComputeSha256Bytes(key)
                Crc32Table.BuildTable()
                checksum = Crc32Table.ComputeChecksum(key)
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
            key = key.Substring(0, 20)
            key = key.Substring(0, 4) + Strings.Decode(15872) + key.Substring(4, 4) + Strings.Decode(15878) + key.Substring(8, 4) _
                    + Strings.Decode(15884) + key.Substring(12, 4) + Strings.Decode(15890) + key.Substring(16, 4)
            Return key
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyAlt(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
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
            Return ComputeHashKey(useFirst, useSecond, useThird, useFourth)
        End Function
        '-----------------------------
        Friend Shared Function MakeLicenseKeyB(ByVal useFirst As Boolean, ByVal useSecond As Boolean, ByVal useThird As Boolean, ByVal useFourth As Boolean) As String
            Dim key As String = Nothing, hash As Byte(), checksum As Byte()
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
        Private Sub New()
        End Sub

#End Region


#Region "helper functions"


        Public Shared Function ColorToRgbString(ByVal color As Color) As String
            Return color.R.ToString(Strings.Decode(16096)) + color.G.ToString(Strings.Decode(16104)) + color.B.ToString(Strings.Decode(16112))
        End Function
        ' Read three-character blocks and convert to color
        Public Shared Function ParseColor(ByVal text As String) As Color
            Return Color.FromArgb(Convert.ToByte(text.Substring(0, 3)), Convert.ToByte(text.Substring(3, 3)), _
                                  Convert.ToByte(text.Substring(6, 3)))
        End Function
        Public Shared Sub DrawIconAt(ByVal icon As Icon, ByVal graphics As Graphics)
            graphics.DrawIcon(icon, 0, 0)
        End Sub

#End Region

#Region "properties"

        Public Shared Function GetCachedKey() As String
            If _cachedGroupKey.Length > 0 Then
                Return _cachedGroupKey
            End If

            Try
                Dim key As String, hash As Byte(), checksum As Byte()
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
                _cachedGroupKey = key
            Catch
                _cachedGroupKey = Strings.Decode(16160)
            End Try

            Return _cachedGroupKey
        End Function

#End Region
    End Class
    Partial Friend Class CustomRsa
        Inherits RSA
        Private Const VersionOne As Integer = 1
        Private Const VersionTwo As Integer = 2
        Private Shared _oidPrefixBytes As Byte()
        Private Shared _digestPrefixBytes As Byte()
        Private _keyByteLength As Integer
        Private _modulus As BigNumber
        Private _publicExponent As BigNumber
        Private _primeP As BigNumber
        Private _primeQ As BigNumber
        Private _exponentDP As BigNumber
        Private _exponentDQ As BigNumber
        Private _crtCoefficient As BigNumber
        Private _privateExponent As BigNumber

        Public Sub New()
            _keyByteLength = 128
        End Sub
        Public Sub New(ByVal keySize As Integer)
            _keyByteLength = keySize \ 8
        End Sub
#Region "IRSAProvider members"
        ' -----------------------------------------------------------
        Public Overrides Sub FromXmlString(ByVal xmlString As String)
            Dim stringReader As New StringReader(xmlString)
            Dim reader As New XmlTextReader(stringReader)
            Dim elementName As String
            Dim nodeType As XmlNodeType
            _privateExponent = Nothing
            _modulus = Nothing
            _publicExponent = Nothing
            _primeP = Nothing
            _primeQ = Nothing
            _exponentDP = Nothing
            _exponentDQ = Nothing
            _crtCoefficient = Nothing
            Do
                nodeType = reader.MoveToContent()
                Select Case nodeType
                    Case XmlNodeType.None
                        Exit Do
                    Case XmlNodeType.Element
                        elementName = reader.Name
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16212), _modulus) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16230), _publicExponent) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16250), _primeP) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16256), _primeQ) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16262), _exponentDP) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16270), _exponentDQ) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16278), _crtCoefficient) Then Continue Do
                        If ReadXmlNumber(reader, elementName, Strings.Decode(16298), _privateExponent) Then Continue Do
                        reader.ReadString()
                    Case XmlNodeType.EndElement
                        reader.ReadEndElement()
                    Case Else
                        Throw New ArgumentException()
                End Select
            Loop
        End Sub
        Public Overrides Sub ImportParameters(ByVal parameters As RSAParameters)
            If Strings.Flag(436) Then
                _modulus = New BigNumber(parameters.Modulus)
                _publicExponent = New BigNumber(parameters.Exponent)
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
            If data.Length <> _keyByteLength Then Throw New ArgumentException(Strings.Decode(16304))
            If ReferenceEquals(_modulus, Nothing) Then Throw New ArgumentException(Strings.Decode(16376))
            Dim value = New BigNumber(data)
            If value >= _modulus Then Throw New ArgumentException(Strings.Decode(16402))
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
            If ReferenceEquals(_privateExponent, Nothing) Then Throw New ArgumentException(Strings.Decode(16520))
            Dim value = New BigNumber(data)
            If value >= _modulus Then Throw New ArgumentException(Strings.Decode(16562))
            value = value.ModPow(_privateExponent, _modulus)
            Dim result As Byte() = value.GetBytes()
            Dim padded As Byte() = PadToLength(result, _keyByteLength)
            Return padded
        End Function
        Public Function IsValidKeyPair() As Boolean
            Dim product As BigNumber = _primeP * _primeQ
            If product <> _modulus Then Return False
            Dim pMinusOne As BigNumber = _primeP - 1
            Dim qMinusOne As BigNumber = _primeQ - 1
            Dim phi As BigNumber = pMinusOne * qMinusOne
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
                If useOaep Then Throw New ArgumentException(Strings.Decode(16608))
                dataLength = data.Length
                padLength = _keyByteLength - 3 - dataLength

                If padLength < 8 Then Throw New ArgumentException(Strings.Decode(16678))

                block = New Byte(_keyByteLength - 1) {}
                block(0) = 0
                block(1) = 2

                padding = New Byte(padLength - 1) {}
                rng = New RNGCryptoServiceProvider()
                rng.GetBytes(padding)
                index = 0
            End If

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

            Dim encrypted As Byte() = RawPublicTransform(block)
            Return encrypted
        End Function
        ' -----------------------------------------------------------
        Public Function DecryptPkcs1(ByVal data As Byte(), ByVal useOaep As Boolean) As Byte()
            Dim block As Byte() = Nothing
            Dim blockLength As Integer = 0
            Dim position As Integer = 0
            If Not Strings.Flag(444) Then
                If useOaep Then Throw New ArgumentException(Strings.Decode(16710))
                block = RawPrivateTransform(data)
                If block(0) <> 0 OrElse block(1) <> 2 Then Throw New ArgumentException(Strings.Decode(16780))
                blockLength = block.Length
                position = 2
                Do While position < blockLength - 1
                    '' skip past the padding up to the first 0x00 byte
                    If block(position) = 0 Then Exit Do
                    position += 1
                Loop
                If position >= blockLength - 1 Then Throw New ArgumentException(Strings.Decode(16830))
            End If
            '' start of real data is the next byte
            position += 1
            Dim length As Integer = blockLength - position
            Dim result = New Byte(length - 1) {}
            Array.Copy(block, position, result, 0, length)
            Return result
        End Function
#End Region


#Region "Fuckit"
        ' parse the string to translate it into HashKind type.
        ' -----------------------------------------------------------
        Public Function GetHashKind(ByVal oid As String) As HashKind
            Dim kind As HashKind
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
            If Not Strings.Flag(448) Then
                hashLength = hash.Length
                padLength = 0

                Select Case kind
                    Case HashKind.None
                        padLength = _keyByteLength - 3 - hashLength ' - bytes needed before the padding
                    Case HashKind.MD2, HashKind.MD4, HashKind.MD5
                        If hashLength <> 16 Then Throw New ArgumentException(Strings.Decode(16942))
                        padLength = _keyByteLength - 3 - 34 ' - bytes needed before the padding
                    Case HashKind.SHA1
                        If hashLength <> 20 Then Throw New ArgumentException(Strings.Decode(17010))
                        padLength = _keyByteLength - 3 - 35 '- bytes needed before the padding
                End Select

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
                    Array.Copy(_oidPrefixBytes, 0, block, padLength + 3, 18)
                    ' set the algorithm id inside the prefix
                    block(padLength + 3 + 13) = CByte(kind)
                    Array.Copy(hash, 0, block, padLength + 3 + 18, hashLength)
                Case HashKind.SHA1
                    Array.Copy(_digestPrefixBytes, 0, block, padLength + 3, 15)
                    Array.Copy(hash, 0, block, padLength + 3 + 15, hashLength)
            End Select

            Dim signature As Byte() = RawPrivateTransform(block)
            Return signature
        End Function


        ' Verify the input using PKCS #1 v1.5 encoding.
        Public Function VerifySignature(ByVal hash As Byte(), ByVal hashOid As String, ByVal signature As Byte()) As Boolean
            Dim kind As HashKind = GetHashKind(hashOid)
            Dim isValid As Boolean = VerifyPaddedSignature(hash, signature, kind)
            Return isValid
        End Function


#End Region
    End Class
End Class
End Namespace
