' Gathers machine identifiers through System.Management queries and keeps each one in a shared
' pair of fields: a cached string and a loaded flag. After the first call, a getter returns the
' cached value without querying again, even when that first lookup failed or found nothing.
' ComputeHashKey turns the chosen identifiers into a key made of MD5 byte pairs, and
' CollectDeviceInfo builds a ConfigSource of report sections. The remaining shared helpers convert
' bytes, digit strings, Base64 and dates, and wrap the stream encrypt and decrypt methods of a
' fresh AesCipher.
Imports System.Management

Imports System.Security.Cryptography

Namespace Configuration
Partial Friend NotInheritable Class AesCipher

    ''' <summary>
    ''' Each value/flag pair works the same way: the flag marks that a lookup was attempted, so an
    ''' empty cached string is returned as it stands rather than queried again.
    ''' </summary>
    Private Shared _cachedDiskDeviceKey As String = ""
    Private Shared _diskDeviceKeyLoaded As Boolean = False
    Private Shared _cachedSecondDiskDeviceKey As String = ""
    Private Shared _secondDiskDeviceKeyLoaded As Boolean = False
    Private Shared _cachedFallbackId As String = ""
    Private Shared _fallbackIdLoaded As Boolean = False
    Private Shared _cachedProcessorId As String = ""
    Private Shared _processorIdLoaded As Boolean = False
    Private Shared _cachedBiosSerial As String = ""
    Private Shared _biosSerialLoaded As Boolean = False
    Private Shared _cachedBaseBoardSerial As String = ""
    Private Shared _baseBoardSerialLoaded As Boolean = False
    Private Shared _cachedProductUuid As String = ""
    Private Shared _productUuidLoaded As Boolean = False
    Private Shared _cachedCompositeId As String = ""
    Private Shared _compositeIdLoaded As Boolean = False
    Private Shared _cachedExtendedId As String = ""
    Private Shared _extendedIdLoaded As Boolean = False
    Private Shared _cachedMotherboardId As String = ""
    Private Shared _motherboardIdLoaded As Boolean = False
    Private Shared _cachedSystemId As String = ""
    Private Shared _systemIdLoaded As Boolean = False
    Private Shared _cachedVolumeId As String = ""
    Private Shared _volumeIdLoaded As Boolean = False

    ''' <summary>
    ''' Each flag either hashes its identifier and appends bytes 3 and 11, or hashes the text built
    ''' so far and appends a different byte pair. Either way the same number of segments is
    ''' appended, and a disabled source still depends on the earlier ones. A final pair taken from a
    ''' hash of the whole text closes the key.
    ''' </summary>
    Friend Shared Function ComputeHashKey(ByVal useProcessor As Boolean, ByVal useProductUuid As Boolean, ByVal useExtended As Boolean, ByVal useSecondDisk As Boolean) As String
        Dim o As String = ""
        ' This sets a shared property, so it applies across the process and stays set after this
        ' method returns.
        Security.Cryptography.RSACryptoServiceProvider.UseMachineKeyStore = True
        ' One MD5 instance is reused for every hash below; each ComputeHash returns 16 bytes, so
        ' indices 0 to 15 are valid.
        Dim p As New Security.Cryptography.MD5CryptoServiceProvider
        Dim hash() As Byte
        If useProcessor Then
            ' Unicode here is UTF-16, so the same value hashed through a different encoding gives
            ' a different o.
            hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(GetProcessorId()))
            o &= hash(3).ToString(Strings.GetString(13234))
            o &= hash(11).ToString(Strings.GetString(13242)) & Strings.GetString(13250)
        Else
            ' With the processor flag off, o starts from a fixed string instead of staying empty,
            ' so the self-hashes that follow have non-empty input.
            o = Strings.GetString(13256)
        End If
        If useProductUuid Then
            hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(GetProductUuid()))
            o &= hash(3).ToString(Strings.GetString(13270))
            o &= hash(11).ToString(Strings.GetString(13278)) & Strings.GetString(13286)
        Else
            ' Example: with useProcessor False and useProductUuid False, this hashes the fixed
            ' starting string and appends bytes 15 and 7 of that hash.
            hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(o))
            o &= hash(15).ToString(Strings.GetString(13292))
            o &= hash(7).ToString(Strings.GetString(13300)) & Strings.GetString(13308)
        End If
        If useExtended Then
            hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(GetExtendedId()))
            o &= hash(3).ToString(Strings.GetString(13314))
            o &= hash(11).ToString(Strings.GetString(13322)) & Strings.GetString(13330)
        Else
            hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(o))
            o &= hash(2).ToString(Strings.GetString(13336))
            o &= hash(14).ToString(Strings.GetString(13344)) & Strings.GetString(13352)
        End If
        If useSecondDisk Then
            hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(GetSecondDiskDeviceKey()))
            o &= hash(3).ToString(Strings.GetString(13358))
            o &= hash(11).ToString(Strings.GetString(13366)) & Strings.GetString(13374)
        Else
            hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(o))
            o &= hash(1).ToString(Strings.GetString(13380))
            o &= hash(9).ToString(Strings.GetString(13388)) & Strings.GetString(13396)
        End If
        ' This hash covers every segment appended so far, so changing any earlier flag or
        ' identifier also changes the last two bytes.
        hash = p.ComputeHash(System.Text.Encoding.Unicode.GetBytes(o))
        o &= hash(1).ToString(Strings.GetString(13402))
        o &= hash(9).ToString(Strings.GetString(13410))
        Return o
    End Function

    ''' <summary>
    ''' Scans instances and takes the first property value that is not empty and passes three
    ''' rejection checks. A rejected value resets s, and the scan goes on to the next instance. The
    ''' flag is set before the query, so a thrown query caches the empty string for good.
    ''' </summary>
    Private Shared Function GetDiskDeviceKey() As String
        If _diskDeviceKeyLoaded Then
            Return _cachedDiskDeviceKey
        End If
        _diskDeviceKeyLoaded = True
        Try
            Dim s As String = String.Empty
            Dim mc As New ManagementClass(Strings.GetString(13418))
            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc
                ' An exception from one instance, such as a property missing, is swallowed and the
                ' scan moves on.
                Try
                    If s = String.Empty Then
                        If mo.Properties(Strings.GetString(13452)) IsNot Nothing Then
                            If mo.Properties(Strings.GetString(13478)).Value IsNot Nothing Then
                                s = mo.Properties(Strings.GetString(13504)).Value.ToString
                                If s.Length > 0 Then
                                    ' First rejection check: a value containing this substring is
                                    ' dropped.
                                    If s.IndexOf(Strings.GetString(13530)) >= 0 Then
                                        s = ""
                                    End If
                                End If
                                If mo.Properties(Strings.GetString(13548)) IsNot Nothing Then
                                    If mo.Properties(Strings.GetString(13570)).Value IsNot Nothing Then
                                        ' Second rejection check: another property, uppercased,
                                        ' must not contain this substring.
                                        If mo.Properties(Strings.GetString(13592)).Value.ToString.ToUpper.IndexOf(Strings.GetString(13614)) >= 0 Then
                                            s = ""
                                        End If
                                    End If
                                End If
                                If mo.Properties(Strings.GetString(13636)) IsNot Nothing Then
                                    If mo.Properties(Strings.GetString(13666)).Value IsNot Nothing Then
                                        ' Third rejection check: the value is dropped when this
                                        ' property equals either of the two strings compared here.
                                        If mo.Properties(Strings.GetString(13696)).Value.ToString = Strings.GetString(13726) Then
                                            s = ""
                                        End If
                                        If mo.Properties(Strings.GetString(13736)).Value.ToString = Strings.GetString(13766) Then
                                            s = ""
                                        End If
                                    End If
                                End If
                                If s.Length = 0 Then
                                    s = String.Empty
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            If s = String.Empty Then
                s = ""
            End If
            _cachedDiskDeviceKey = s
            If _cachedDiskDeviceKey.Length > 0 Then
                ' Only the text after the last backslash is kept. For "A\B\C123" the result is
                ' "C123"; a value with no backslash is left unchanged.
                Dim parts() As String = _cachedDiskDeviceKey.Split(New Char() {"\"c})
                _cachedDiskDeviceKey = parts(parts.Length - 1)
            End If
        Catch
            _cachedDiskDeviceKey = ""
        End Try
        Return _cachedDiskDeviceKey
    End Function

    ''' <summary>
    ''' Same scan as GetDiskDeviceKey, but over its own class and properties and with two rejection
    ''' checks instead of three. The result is cached separately, and ComputeHashKey hashes it when
    ''' useSecondDisk is True.
    ''' </summary>
    Private Shared Function GetSecondDiskDeviceKey() As String
        If _secondDiskDeviceKeyLoaded Then
            Return _cachedSecondDiskDeviceKey
        End If
        _secondDiskDeviceKeyLoaded = True
        Try
            Dim s As String = String.Empty
            Dim mc As New ManagementClass(Strings.GetString(13778))
            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc
                Try
                    If s = String.Empty Then
                        If mo.Properties(Strings.GetString(13812)) IsNot Nothing Then
                            If mo.Properties(Strings.GetString(13838)).Value IsNot Nothing Then
                                s = mo.Properties(Strings.GetString(13864)).Value.ToString
                                If s.Length > 0 Then
                                    If s.IndexOf(Strings.GetString(13890)) >= 0 Then
                                        s = ""
                                    End If
                                End If
                                If mo.Properties(Strings.GetString(13908)) IsNot Nothing Then
                                    If mo.Properties(Strings.GetString(13938)).Value IsNot Nothing Then
                                        ' A value is dropped when this property equals either of
                                        ' the two strings compared on these lines.
                                        If mo.Properties(Strings.GetString(13968)).Value.ToString = Strings.GetString(13998) Then
                                            s = ""
                                        End If
                                        If mo.Properties(Strings.GetString(14008)).Value.ToString = Strings.GetString(14038) Then
                                            s = ""
                                        End If
                                    End If
                                End If
                                If s.Length = 0 Then
                                    s = String.Empty
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            If s = String.Empty Then
                s = ""
            End If
            _cachedSecondDiskDeviceKey = s
            If _cachedSecondDiskDeviceKey.Length > 0 Then
                ' Only the text after the last backslash is kept, as in GetDiskDeviceKey.
                Dim parts() As String = _cachedSecondDiskDeviceKey.Split(New Char() {"\"c})
                _cachedSecondDiskDeviceKey = parts(parts.Length - 1)
            End If
        Catch
            _cachedSecondDiskDeviceKey = ""
        End Try
        Return _cachedSecondDiskDeviceKey
    End Function

    ''' <summary>
    ''' The flag is set before the call, so a failure caches the fixed replacement string instead of
    ''' retrying DiskSerialReader on later calls.
    ''' </summary>
    Private Shared Function GetFallbackId() As String
        If _fallbackIdLoaded Then
            Return _cachedFallbackId
        End If
        _fallbackIdLoaded = True
        Try
            _cachedFallbackId = DiskSerialReader.GetSerialNumber()
        Catch
            _cachedFallbackId = Strings.GetString(14050)
        End Try
        Return _cachedFallbackId
    End Function

    ''' <summary>
    ''' Takes the first instance whose property converts to a non-empty string. A Nothing value
    ''' makes ToString throw, which is caught, and the next instance is tried.
    ''' </summary>
    Private Shared Function GetProcessorId() As String
        If Not _processorIdLoaded Then
            Try
                Dim s As String = String.Empty
                Dim mc As New ManagementClass(Strings.GetString(14084))
                Dim moc As ManagementObjectCollection = mc.GetInstances
                For Each mo As ManagementObject In moc
                    If s = String.Empty Then
                        Try
                            s = mo.Properties(Strings.GetString(14118)).Value.ToString
                            If s.Length = 0 Then
                                s = String.Empty
                            Else
                                Exit For
                            End If
                        Catch
                        End Try
                    End If
                Next
                ' This assignment is only reached when the query itself does not throw. Otherwise
                ' the cached value stays as it was, but the flag below is still set.
                _cachedProcessorId = s
            Catch
            End Try
            _processorIdLoaded = True
        End If
        If _cachedProcessorId = String.Empty Then
            _cachedProcessorId = ""
        End If
        Return _cachedProcessorId
    End Function

    ''' <summary>
    ''' Unlike most getters here, the flag is set only after the query, yet it is set whether or not
    ''' the query succeeded. An exception thus still leaves an empty serial cached.
    ''' </summary>
    Private Shared Function GetBiosSerial() As String
        If _biosSerialLoaded Then
            Return _cachedBiosSerial
        End If
        Dim s As String = String.Empty
        Try
            If s = String.Empty Then
                Dim mc As New ManagementClass(Strings.GetString(14144))
                Dim moc As ManagementObjectCollection = mc.GetInstances
                For Each mo As ManagementObject In moc
                    If s = String.Empty Then
                        Try
                            s = mo.Properties(Strings.GetString(14186)).Value.ToString
                            If s.Length = 0 Then
                                s = String.Empty
                            Else
                                Exit For
                            End If
                        Catch
                        End Try
                    End If
                Next
            End If
        Catch
        End Try
        _cachedBiosSerial = s
        _biosSerialLoaded = True
        If _cachedBiosSerial = String.Empty Then
            _cachedBiosSerial = ""
        End If
        Return _cachedBiosSerial
    End Function

    ''' <summary>
    ''' Only instances whose first property is non-null and True are used. DirectCast throws
    ''' InvalidCastException when that value is not a Boolean, and the catch skips to the next
    ''' instance.
    ''' </summary>
    Private Shared Function GetBaseBoardSerial() As String
        If Not _baseBoardSerialLoaded Then
            Try
                Dim s As String = String.Empty
                Dim mc As New ManagementClass(Strings.GetString(14214))
                Dim moc As ManagementObjectCollection = mc.GetInstances
                For Each mo As ManagementObject In moc
                    ' The loop ends at the start of the next pass once a value is found. A value
                    ' that becomes empty after Replace does not stop the scan.
                    If s <> String.Empty Then
                        Exit For
                    End If
                    Try
                        If Not mo(Strings.GetString(14284)) Is Nothing Then
                            If DirectCast(mo(Strings.GetString(14306)), Boolean) Then
                                If Not mo(Strings.GetString(14328)) Is Nothing Then
                                    s = mo(Strings.GetString(14352)).ToString
                                    ' Every occurrence of this substring is removed from the
                                    ' value.
                                    s = s.Replace(Strings.GetString(14376), "")
                                End If
                            End If
                        End If
                    Catch
                    End Try
                Next
                _cachedBaseBoardSerial = s
            Catch
            End Try
            _baseBoardSerialLoaded = True
        End If
        If _cachedBaseBoardSerial = String.Empty Then
            _cachedBaseBoardSerial = ""
        End If
        Return _cachedBaseBoardSerial
    End Function

    ''' <summary>
    ''' A value from NetworkAdapterInfo.GetMacAddress is used first, and the query below runs only
    ''' when that returns an empty string. If the call throws or returns Nothing, s.Length throws,
    ''' and the empty cache is kept with the flag set.
    ''' </summary>
    Private Shared Function GetProductUuid() As String
        If Not _productUuidLoaded Then
            Try
                Dim s As String = NetworkAdapterInfo.GetMacAddress()
                If s.Length = 0 Then
                    s = String.Empty
                    Dim mc As New ManagementClass(Strings.GetString(14382))
                    Dim moc As ManagementObjectCollection = mc.GetInstances
                    For Each mo As ManagementObject In moc
                        If s <> String.Empty Then
                            Exit For
                        End If
                        Try
                            If Not mo(Strings.GetString(14452)) Is Nothing Then
                                If DirectCast(mo(Strings.GetString(14474)), Boolean) Then
                                    If Not mo(Strings.GetString(14496)) Is Nothing Then
                                        If mo(Strings.GetString(14520)).ToString.Length > 0 Then
                                            ' The value is uppercased before the substring is
                                            ' removed, so the result does not depend on the casing
                                            ' the source reports.
                                            s = mo(Strings.GetString(14544)).ToString.ToUpper
                                            s = s.Replace(Strings.GetString(14568), "")
                                        End If
                                    End If
                                End If
                            End If
                        Catch
                        End Try
                    Next
                End If
                _cachedProductUuid = s
            Catch
            End Try
            _productUuidLoaded = True
        End If
        If _cachedProductUuid = String.Empty Then
            _cachedProductUuid = ""
        End If
        Return _cachedProductUuid
    End Function

    ''' <summary>
    ''' Both parts come from their own cached getters, so repeated calls here do not query again.
    ''' </summary>
    Private Shared Function GetCompositeId() As String
        If Not _compositeIdLoaded Then
            Try
                _cachedCompositeId = GetMotherboardId() & Strings.GetString(14574) & GetSystemId()
            Catch
            End Try
            _compositeIdLoaded = True
        End If
        If _cachedCompositeId = String.Empty Then
            _cachedCompositeId = ""
        End If
        Return _cachedCompositeId
    End Function

    ''' <summary>
    ''' Used by ComputeHashKey when useExtended is True. It joins the motherboard, system and volume
    ''' values with two separators, and an empty part still keeps its separator.
    ''' </summary>
    Private Shared Function GetExtendedId() As String
        If Not _extendedIdLoaded Then
            Try
                _cachedExtendedId = GetMotherboardId() & Strings.GetString(14580) & GetSystemId() & Strings.GetString(14586) & GetVolumeId()
            Catch
            End Try
            _extendedIdLoaded = True
        End If
        If _cachedExtendedId = String.Empty Then
            _cachedExtendedId = ""
        End If
        Return _cachedExtendedId
    End Function

    ''' <summary>
    ''' QueryMotherboardId catches its own exceptions, so the flag is always set once this runs.
    ''' </summary>
    Private Shared Function GetMotherboardId() As String
        If Not _motherboardIdLoaded Then
            _cachedMotherboardId = QueryMotherboardId()
            _motherboardIdLoaded = True
        End If
        Return _cachedMotherboardId
    End Function

    ''' <summary>
    ''' Returns the first instance value that is neither Nothing nor empty. Per-instance errors are
    ''' skipped, and any other failure gives an empty string.
    ''' </summary>
    Private Shared Function QueryMotherboardId() As String
        Try
            Dim s As String = String.Empty
            Dim mc As New ManagementClass(Strings.GetString(14592))
            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc
                Try
                    If mo.Properties(Strings.GetString(14626)) IsNot Nothing Then
                        If mo.Properties(Strings.GetString(14644)).Value IsNot Nothing Then
                            If s = String.Empty Then
                                s = mo.Properties(Strings.GetString(14662)).Value.ToString
                                If s.Length = 0 Then
                                    s = String.Empty
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            If s = String.Empty Then
                s = ""
            End If
            Return s
        Catch
            Return ""
        End Try
    End Function

    Private Shared Function GetSystemId() As String
        If Not _systemIdLoaded Then
            _cachedSystemId = QuerySystemId()
            _systemIdLoaded = True
        End If
        Return _cachedSystemId
    End Function

    ''' <summary>
    ''' Same first-non-empty scan as QueryMotherboardId, over its own class and property.
    ''' </summary>
    Private Shared Function QuerySystemId() As String
        Try
            Dim s As String = String.Empty
            Dim mc As New ManagementClass(Strings.GetString(14680))
            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc
                Try
                    If s = String.Empty Then
                        If mo.Properties(Strings.GetString(14714)) IsNot Nothing Then
                            If mo.Properties(Strings.GetString(14742)).Value IsNot Nothing Then
                                s = mo.Properties(Strings.GetString(14770)).Value.ToString
                                If s.Length = 0 Then
                                    s = String.Empty
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            If s = String.Empty Then
                s = ""
            End If
            Return s
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Friend, unlike the other cached getters, and cached the same way.
    ''' </summary>
    Friend Shared Function GetVolumeId() As String
        If Not _volumeIdLoaded Then
            _cachedVolumeId = QueryVolumeId()
            _volumeIdLoaded = True
        End If
        Return _cachedVolumeId
    End Function

    ''' <summary>
    ''' Same first-non-empty scan, over its own class and property. Errors give an empty string.
    ''' </summary>
    Private Shared Function QueryVolumeId() As String
        Try
            Dim s As String = String.Empty
            Dim mc As New ManagementClass(Strings.GetString(14798))
            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc
                Try
                    If s = String.Empty Then
                        If mo.Properties(Strings.GetString(14832)) IsNot Nothing Then
                            If mo.Properties(Strings.GetString(14860)).Value IsNot Nothing Then
                                s = mo.Properties(Strings.GetString(14888)).Value.ToString
                                If s.Length = 0 Then
                                    s = String.Empty
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            If s = String.Empty Then
                s = ""
            End If
            Return s
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Not cached: each call queries again. Three independent blocks each read only the first
    ''' instance (Exit For) into one ReportSection, and a property whose Value is Nothing is
    ''' recorded as an empty value. If a block throws, for example on a missing property, that
    ''' block's section is never added, but the other blocks still run.
    ''' </summary>
    Friend Shared Function CollectDeviceInfo() As ConfigSource
        Dim info As New ConfigSource
        Dim moc As ManagementObjectCollection = Nothing
        Dim mc As ManagementClass = Nothing
        Try
            mc = New ManagementClass(Strings.GetString(14916))
            moc = mc.GetInstances
            For Each mo As ManagementObject In moc
                Dim oInfo As New ReportSection(Strings.GetString(14940))
                If mo.Properties(Strings.GetString(14952)).Value IsNot Nothing Then
                    oInfo.AddValue(Strings.GetString(14980), mo.Properties(Strings.GetString(15008)).Value.ToString, "")
                Else
                    oInfo.AddValue(Strings.GetString(15036), "", "")
                End If

                If mo.Properties(Strings.GetString(15064)).Value IsNot Nothing Then
                    oInfo.AddValue(Strings.GetString(15082), mo.Properties(Strings.GetString(15100)).Value.ToString, "")
                Else
                    oInfo.AddValue(Strings.GetString(15118), "", "")
                End If

                If mo.Properties(Strings.GetString(15136)).Value IsNot Nothing Then
                    oInfo.AddValue(Strings.GetString(15174), mo.Properties(Strings.GetString(15212)).Value.ToString, "")
                Else
                    oInfo.AddValue(Strings.GetString(15250), "", "")
                End If
                info.Sections().Add(oInfo)
                Exit For
            Next
        Catch
        End Try

        Try
            mc = New ManagementClass(Strings.GetString(15288))
            moc = mc.GetInstances
            For Each mo As ManagementObject In moc
                Dim oInfo As New ReportSection(Strings.GetString(15322))
                If mo.Properties(Strings.GetString(15336)).Value IsNot Nothing Then
                    oInfo.AddValue(Strings.GetString(15364), mo.Properties(Strings.GetString(15392)).Value.ToString, "")
                Else
                    oInfo.AddValue(Strings.GetString(15420), "", "")
                End If
                info.Sections().Add(oInfo)
                Exit For
            Next
        Catch
        End Try

        Try
            mc = New ManagementClass(Strings.GetString(15448))
            moc = mc.GetInstances
            For Each mo As ManagementObject In moc
                Dim oInfo As New ReportSection(Strings.GetString(15482))
                If mo.Properties(Strings.GetString(15504)).Value IsNot Nothing Then
                    oInfo.AddValue(Strings.GetString(15532), mo.Properties(Strings.GetString(15560)).Value.ToString, "")
                Else
                    oInfo.AddValue(Strings.GetString(15588), "", "")
                End If
                If mo.Properties(Strings.GetString(15616)).Value IsNot Nothing Then
                    oInfo.AddValue(Strings.GetString(15628), mo.Properties(Strings.GetString(15640)).Value.ToString, "")
                Else
                    oInfo.AddValue(Strings.GetString(15652), "", "")
                End If
                If mo.Properties(Strings.GetString(15664)).Value IsNot Nothing Then
                    oInfo.AddValue(Strings.GetString(15690), mo.Properties(Strings.GetString(15716)).Value.ToString, "")
                Else
                    oInfo.AddValue(Strings.GetString(15742), "", "")
                End If
                info.Sections().Add(oInfo)
                Exit For
            Next
        Catch
        End Try
        Return info
    End Function

    ''' <summary>
    ''' An instance method, unlike the rest: each byte of CollectSystemInfoReport's result is
    ''' formatted and the results are concatenated. An empty array gives an empty string.
    ''' </summary>
    Public Function ToHexString() As String
        Dim buffer() As Byte = CollectSystemInfoReport()
        Dim s As String = ""
        Dim i As Integer
        For i = 0 To buffer.Length - 1
            s &= buffer(i).ToString(Strings.GetString(15768))
        Next
        Return s
    End Function

    ''' <summary>
    ''' Packs a date into four bytes: two from the formatted year text, then month and day. When the
    ''' year text reads 2024, the date 15 March gives {20, 24, 3, 15} before encryption. The year
    ''' text must have at least four characters, and each two-character piece must parse as a byte.
    ''' </summary>
    Public Shared Function EncodeDate(ByVal value As DateTime) As String
        Dim buf(3) As Byte

        buf(0) = Convert.ToByte(value.Year.ToString(Strings.GetString(15776)).Substring(0, 2))
        buf(1) = Convert.ToByte(value.Year.ToString(Strings.GetString(15784)).Substring(2, 2))
        buf(2) = Convert.ToByte(value.Month)
        buf(3) = Convert.ToByte(value.Day)
        Return EncodeBytes(buf)
    End Function

    ''' <summary>
    ''' Reads three characters per byte as decimal text and ignores any leftover characters. It
    ''' decrypts the bytes, then rebuilds the year by joining the formatted texts of bytes 0 and 1.
    ''' A month or day out of range makes the DateTime constructor throw.
    ''' </summary>
    Public Shared Function DecodeDate(ByVal digits As String) As DateTime
        Dim buffer() As Byte
        ' When fewer than three characters are given, this sizes the array to length zero.
        ReDim buffer(digits.Length \ 3 - 1)
        For i As Integer = 0 To digits.Length \ 3 - 1
            buffer(i) = Convert.ToByte(digits.Substring(i * 3, 3))
        Next
        Dim stream As New System.IO.MemoryStream
        stream.Write(buffer, 0, buffer.Length)
        stream.Position = 0
        Dim cipher As New AesCipher
        buffer = cipher.DecryptStream(stream, True)
        ' Under the example above, 20 and 24 are joined as text and parsed back to 2024, provided
        ' each byte formats as two digits.
        Dim year As Integer = Convert.ToInt32(buffer(0).ToString(Strings.GetString(15792)) & buffer(1).ToString(Strings.GetString(15800)))
        Dim month As Integer = Convert.ToInt32(buffer(2))
        Dim day As Integer = Convert.ToInt32(buffer(3))

        Return New DateTime(year, month, day)
    End Function

    ''' <summary>
    ''' Decoding reads exactly three characters per byte, so a round trip through DecodeDate or
    ''' DecodeDigitsToString holds only when this format writes each byte as three characters.
    ''' </summary>
    Public Shared Function BytesToDigits(ByVal bytes() As Byte) As String
        Dim s As String = ""
        For i As Integer = 0 To bytes.Length - 1
            s &= bytes(i).ToString(Strings.GetString(15808))
        Next
        Return s
    End Function

    Public Shared Function EncodeBytes(ByVal bytes() As Byte) As String
        Dim stream As New System.IO.MemoryStream
        ' The stream is rewound after writing so that EncryptStream reads from the first byte.
        stream.Write(bytes, 0, bytes.Length)
        stream.Position = 0
        Dim cipher As New AesCipher
        Return BytesToDigits(cipher.EncryptStream(stream, True))
    End Function

    ''' <summary>
    ''' The Base64 ciphertext is passed through ComputeSha256Base64, so the result is a hash, and
    ''' DecryptFromBase64 cannot turn it back into text.
    ''' </summary>
    Public Shared Function EncryptToBase64Url(ByVal text As String, ByVal key() As Byte) As String
        Dim original(text.Length - 1) As Byte
        For i As Integer = 0 To text.Length - 1
            ' Convert.ToByte(Char) throws OverflowException for characters above U+00FF, so the
            ' text must stay in that range.
            original(i) = Convert.ToByte(text(i))
        Next
        Dim stream As New System.IO.MemoryStream
        stream.Write(original, 0, original.Length)
        stream.Position = 0
        Dim cipher As New AesCipher
        Dim encrypted() As Byte = cipher.EncryptStreamWithKeyAndIv(stream, key, True)
        Return ComputeSha256Base64(Convert.ToBase64String(encrypted))
    End Function

    ''' <summary>
    ''' Only DecryptFromBase64 with the same key can reverse this.
    ''' </summary>
    Public Shared Function EncryptToBase64(ByVal text As String, ByVal key() As Byte) As String
        ' Each character must be at most U+00FF, or Convert.ToByte throws OverflowException.
        Dim original(text.Length - 1) As Byte
        For i As Integer = 0 To text.Length - 1
            original(i) = Convert.ToByte(text(i))
        Next
        Dim stream As New System.IO.MemoryStream
        stream.Write(original, 0, original.Length)
        stream.Position = 0
        Dim cipher As New AesCipher
        Dim encrypted() As Byte = cipher.EncryptStreamWithKeyAndIv(stream, key, True)
        Return Convert.ToBase64String(encrypted)
    End Function

    Public Shared Function DecryptFromBase64(ByVal encoded As String, ByVal key() As Byte) As String
        ' Convert.FromBase64String throws FormatException when the input is not valid Base64.
        Dim original() As Byte = Convert.FromBase64String(encoded)
        Dim stream As New System.IO.MemoryStream
        stream.Write(original, 0, original.Length)
        stream.Position = 0
        Dim cipher As New AesCipher
        Dim decrypted() As Byte = cipher.DecryptStreamWithKeyAndIv(stream, key, True)

        Dim text As String = ""
        For i As Integer = 0 To decrypted.Length - 1
            ' ChrW maps each byte 0 to 255 back to U+0000 to U+00FF, undoing the per-character
            ' Convert.ToByte in EncryptToBase64.
            text &= ChrW(decrypted(i))
        Next
        Return text
    End Function

    ''' <summary>
    ''' Same one-byte-per-character rule as EncryptToBase64; the bytes go through EncodeBytes, and
    ''' DecodeDigitsToString reverses them.
    ''' </summary>
    Public Shared Function StringToEncodedDigits(ByVal text As String) As String
        Dim bytes(text.Length - 1) As Byte
        For i As Integer = 0 To text.Length - 1
            bytes(i) = Convert.ToByte(text(i))
        Next
        Return EncodeBytes(bytes)
    End Function

    Public Shared Function DecodeDigitsToString(ByVal digits As String) As String
        Dim original() As Byte
        ' Every three characters become one byte, and leftover characters at the end are ignored.
        ReDim original(digits.Length \ 3 - 1)
        For i As Integer = 0 To digits.Length \ 3 - 1
            original(i) = Convert.ToByte(digits.Substring(i * 3, 3))
        Next
        Dim stream As New System.IO.MemoryStream
        stream.Write(original, 0, original.Length)
        stream.Position = 0
        Dim cipher As New AesCipher
        Dim decrypted() As Byte = cipher.DecryptStream(stream, True)

        Dim s As String = ""
        For i As Integer = 0 To decrypted.Length - 1
            ' Convert.ToChar maps each decrypted byte to the character with the same code, undoing
            ' StringToEncodedDigits.
            s &= Convert.ToChar(decrypted(i))
        Next
        Return s
    End Function

End Class
End Namespace
