' Builds machine identification strings from hardware and system properties, read through WMI
' (System.Management) and two helpers in Configuration.AesCipher. Three Compose functions join the
' selected components with separators. ComposeHashedIdentifier instead turns each selected
' component into a short MD5-derived fragment and adds a trailing fragment computed over the whole
' result. Each component getter pairs a value field with a Boolean read flag and reads its source
' only on the first call, and it swallows failures so that it returns a string instead of
' throwing. The two composite getters share the cached processor, disk signature and base board
' values, and all WMI class names, property names, separators and format strings come from
' ResourceStrings by numeric id.
Imports System.Text
Imports System.Security.Cryptography
Imports System.Management
Imports Resources2

Namespace SystemIdentity

Partial Friend NotInheritable Class SystemInfo


#Region "ID Methods"

    ''' <summary>
    ''' Concatenates the selected components in a fixed order: hardware id, adapter address,
    ''' processor/disk id, then system serial. A separator is added before a component only when the
    ''' text built so far is non-empty, so a disabled or empty leading component leaves no leading
    ''' separator. An empty component after a non-empty one still gets its separator. Example:
    ''' hardware id "A", adapter address "" and processor/disk "B" give "A" + sep1 + "" + sep2 +
    ''' "B". With every flag False the result is "".
    ''' </summary>
    Friend Shared Function ComposeIdentifier(ByVal includeHardwareId As Boolean, ByVal includeAdapterAddress As Boolean, ByVal includeProcessorDisk As Boolean, ByVal includeSystemSerial As Boolean) As String

        Dim o As String = ""
        If includeHardwareId Then o = GetHardwareId()
        If includeAdapterAddress Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13376)
            o += GetAdapterAddress()
        End If
        If includeProcessorDisk Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13382)
            o += GetProcessorDiskId()
        End If
        If includeSystemSerial Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13388)
            o += GetSystemSerial()
        End If

        Return o
    End Function


    ''' <summary>
    ''' Uses the same joining rule as ComposeIdentifier, with a different order and different
    ''' sources: board serial, volume or adapter id, processor/disk/board id, then hardware id. Each
    ''' separator has its own resource id, and any change in order or separators changes the
    ''' produced text for every machine.
    ''' </summary>
    Friend Shared Function ComposeIdentifierV2(ByVal includeBoardSerial As Boolean, ByVal includeVolumeOrAdapterId As Boolean, ByVal includeProcessorDiskBoard As Boolean, ByVal includeHardwareId As Boolean) As String

        Dim o As String = ""
        If includeBoardSerial Then o = GetBoardSerial()
        If includeVolumeOrAdapterId Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13394)
            o += GetVolumeOrAdapterId()
        End If
        If includeProcessorDiskBoard Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13400)
            o += GetProcessorDiskBoardId()
        End If
        If includeHardwareId Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13406)
            o += GetHardwareId()
        End If

        Return o
    End Function

    ''' <summary>
    ''' Differs from ComposeIdentifierV2 only in the last slot, which appends the disk model from
    ''' GetDiskModel instead of the hardware id.
    ''' </summary>
    Friend Shared Function ComposeIdentifierV3(ByVal includeBoardSerial As Boolean, ByVal includeVolumeOrAdapterId As Boolean, ByVal includeProcessorDiskBoard As Boolean, ByVal includeDiskModel As Boolean) As String

        Dim o As String = ""
        If includeBoardSerial Then o = GetBoardSerial()
        If includeVolumeOrAdapterId Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13412)
            o += GetVolumeOrAdapterId()
        End If
        If includeProcessorDiskBoard Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13418)
            o += GetProcessorDiskBoardId()
        End If
        If includeDiskModel Then
            If o.Length > 0 Then o += ResourceStrings.GetString(13424)
            o += GetDiskModel()
        End If

        Return o
    End Function


    ''' <summary>
    ''' Builds the result slot by slot. For an enabled slot, the component is encoded as UTF-16
    ''' (Encoding.Unicode) and hashed with MD5, and bytes 3 and 11 of the 16-byte digest are
    ''' formatted and appended with a suffix. For a disabled slot, the digest is taken over the
    ''' output built so far and other byte pairs are used (15 and 7, 2 and 14, 1 and 9). Disabled
    ''' slots therefore still add text that depends on the earlier slots.
    ''' </summary>
    Friend Shared Function ComposeHashedIdentifier(ByVal useBoardSerial As Boolean, ByVal useVolumeOrAdapterId As Boolean, ByVal useProcessorDiskBoard As Boolean, ByVal useDiskIdentifier As Boolean) As String

        Dim o As String = ""
        ' This static property is process-wide, so it also affects RSACryptoServiceProvider
        ' instances created elsewhere in the process after this call.
        RSACryptoServiceProvider.UseMachineKeyStore = True
        ' One MD5 instance serves every digest in this call, and each ComputeHash returns a fresh
        ' 16-byte array, so indices 0 to 15 are valid.
        Dim p As New MD5CryptoServiceProvider
        Dim hash As Byte()
        If useBoardSerial Then
            hash = p.ComputeHash(Encoding.Unicode.GetBytes(GetBoardSerial()))
            o += hash(3).ToString(ResourceStrings.GetString(13430))
            o += hash(11).ToString(ResourceStrings.GetString(13438)) & ResourceStrings.GetString(13446)
        Else
            ' With the board slot disabled, the output starts from a fixed resource string, and
            ' the following disabled slots hash that text rather than an empty input.
            o = ResourceStrings.GetString(13452)
        End If
        If useVolumeOrAdapterId Then
            hash = p.ComputeHash(Encoding.Unicode.GetBytes(GetVolumeOrAdapterId()))
            o += hash(3).ToString(ResourceStrings.GetString(13466))
            o += hash(11).ToString(ResourceStrings.GetString(13474)) & ResourceStrings.GetString(13482)
        Else
            ' Hashes the accumulated output, so this fragment changes whenever the board fragment
            ' changes.
            hash = p.ComputeHash(Encoding.Unicode.GetBytes(o))
            o += hash(15).ToString(ResourceStrings.GetString(13488))
            o += hash(7).ToString(ResourceStrings.GetString(13496)) & ResourceStrings.GetString(13504)
        End If
        If useProcessorDiskBoard Then
            hash = p.ComputeHash(Encoding.Unicode.GetBytes(GetProcessorDiskBoardId()))
            o += hash(3).ToString(ResourceStrings.GetString(13510))
            o += hash(11).ToString(ResourceStrings.GetString(13518)) & ResourceStrings.GetString(13526)
        Else
            hash = p.ComputeHash(Encoding.Unicode.GetBytes(o))
            o += hash(2).ToString(ResourceStrings.GetString(13532))
            o += hash(14).ToString(ResourceStrings.GetString(13540)) & ResourceStrings.GetString(13548)
        End If
        If useDiskIdentifier Then
            hash = p.ComputeHash(Encoding.Unicode.GetBytes(GetDiskIdentifier()))
            o += hash(3).ToString(ResourceStrings.GetString(13554))
            o += hash(11).ToString(ResourceStrings.GetString(13562)) & ResourceStrings.GetString(13570)
        Else
            hash = p.ComputeHash(Encoding.Unicode.GetBytes(o))
            o += hash(1).ToString(ResourceStrings.GetString(13576))
            o += hash(9).ToString(ResourceStrings.GetString(13584)) & ResourceStrings.GetString(13592)
        End If
        ' The last pair comes from the digest of the complete output, including every fragment and
        ' suffix, so a change in any slot also changes these final characters.
        hash = p.ComputeHash(Encoding.Unicode.GetBytes(o))
        o += hash(1).ToString(ResourceStrings.GetString(13598))
        o += hash(9).ToString(ResourceStrings.GetString(13606))
        Return o

    End Function


    ''' <summary>
    ''' Cached result of GetDiskModel, used only by ComposeIdentifierV3. It is meaningful only once
    ''' diskModelRead is True.
    ''' </summary>
    Private Shared diskModel As String

    Private Shared diskModelRead As Boolean

    ''' <summary>
    ''' Scans the WMI instances for the first value that passes three filters. The value is cleared
    ''' if it contains a given substring, if a second property upper-cased contains another
    ''' substring, or if a third property equals either of two fixed strings. The first surviving
    ''' non-empty value stops the scan. The value is then cut to the text after its last backslash,
    ''' for example "A\B\C" becomes "C", and a value with no backslash is kept whole.
    ''' </summary>
    Private Shared Function GetDiskModel() As String

        If diskModelRead = False Then
            ' The flag is set before the query, so an empty or failed read is cached and is not
            ' retried on later calls.
            diskModelRead = True
            Try
                Dim a As String = String.Empty
                Dim mc As New ManagementClass(ResourceStrings.GetString(13614))
                Dim moc As ManagementObjectCollection = mc.GetInstances
                For Each mo As ManagementObject In moc
                    ' An exception while reading one instance is swallowed and the scan moves on
                    ' to the next instance.
                    Try
                        If a = String.Empty Then
                            If (Not (mo.Properties.Item(ResourceStrings.GetString(13648)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(13674)).Value Is Nothing)) Then
                                a = mo.Properties.Item(ResourceStrings.GetString(13700)).Value.ToString
                                If a.Length > 0 Then
                                    If a.IndexOf(ResourceStrings.GetString(13726)) >= 0 Then
                                        a = ""
                                    End If
                                End If
                                If (Not (mo.Properties.Item(ResourceStrings.GetString(13744)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(13766)).Value Is Nothing)) Then
                                    If mo.Properties.Item(ResourceStrings.GetString(13788)).Value.ToString.ToUpper.IndexOf(ResourceStrings.GetString(13810)) >= 0 Then
                                        a = ""
                                    End If
                                End If
                                If (Not (mo.Properties.Item(ResourceStrings.GetString(13832)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(13862)).Value Is Nothing)) Then
                                    If mo.Properties.Item(ResourceStrings.GetString(13892)).Value.ToString = ResourceStrings.GetString(13922) Then
                                        a = ""
                                    End If
                                    If mo.Properties.Item(ResourceStrings.GetString(13932)).Value.ToString = ResourceStrings.GetString(13962) Then
                                        a = ""
                                    End If
                                End If
                                ' Resetting to empty keeps the scan going. Only a value that
                                ' survived every filter ends it.
                                If a.Length = 0 Then
                                    a = String.Empty
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    Catch
                    End Try
                Next mo
                If (a = String.Empty) Then
                    a = ""
                End If
                diskModel = a
                If (diskModel.Length > 0) Then
                    ' Split returns at least one element, so the last index exists for any
                    ' non-empty string.
                    Dim parts() As String = diskModel.Split("\"c)
                    diskModel = parts(parts.Length - 1)
                End If
            Catch
                ' Any failure of the class query itself caches "" for the rest of the process.
                diskModel = ""
            End Try
        End If
        Return diskModel
    End Function


    ''' <summary>
    ''' Cached result of GetDiskIdentifier, used only by ComposeHashedIdentifier.
    ''' </summary>
    Private Shared diskIdentifier As String

    Private Shared diskIdentifierRead As Boolean

    ''' <summary>
    ''' Runs the same scan as GetDiskModel with its own resource-named class and properties, but
    ''' with two filters instead of three. The value is cleared if it contains a given substring, or
    ''' if a second property equals either of two fixed strings. The first surviving non-empty value
    ''' is kept and cut to the text after its last backslash.
    ''' </summary>
    Private Shared Function GetDiskIdentifier() As String

        If diskIdentifierRead = False Then
            diskIdentifierRead = True
            Try
                Dim a As String = String.Empty
                Dim mc As New ManagementClass(ResourceStrings.GetString(13974))
                Dim moc As ManagementObjectCollection = mc.GetInstances
                For Each mo As ManagementObject In moc
                    Try
                        If a = String.Empty Then
                            If (Not (mo.Properties.Item(ResourceStrings.GetString(14008)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(14034)).Value Is Nothing)) Then
                                a = mo.Properties.Item(ResourceStrings.GetString(14060)).Value.ToString

                                If a.Length > 0 Then
                                    If a.IndexOf(ResourceStrings.GetString(14086)) >= 0 Then
                                        a = ""
                                    End If
                                End If

                                If (Not (mo.Properties.Item(ResourceStrings.GetString(14104)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(14134)).Value Is Nothing)) Then
                                    If mo.Properties.Item(ResourceStrings.GetString(14164)).Value.ToString = ResourceStrings.GetString(14194) Then
                                        a = ""
                                    End If
                                    If mo.Properties.Item(ResourceStrings.GetString(14204)).Value.ToString = ResourceStrings.GetString(14234) Then
                                        a = ""
                                    End If
                                End If
                                If (a.Length = 0) Then
                                    a = String.Empty
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    Catch
                    End Try
                Next mo
                If (a = String.Empty) Then
                    a = ""
                End If
                diskIdentifier = a

                If (diskIdentifier.Length > 0) Then
                    Dim parts() As String = diskIdentifier.Split("\"c)
                    diskIdentifier = parts(parts.Length - 1)
                End If
            Catch : diskIdentifier = ""
            End Try
        End If
        Return diskIdentifier

    End Function


    Private Shared hardwareId As String


    Private Shared hardwareIdRead As Boolean

    ''' <summary>
    ''' Delegates to DiskSerialReader.GetSerialNumber on the first call. If that throws, a fixed
    ''' fallback text from resources is cached in place of the exception and the read is not
    ''' retried.
    ''' </summary>
    Private Shared Function GetHardwareId() As String
        If Not hardwareIdRead Then
            hardwareIdRead = True
            Try
                hardwareId = Global.Configuration.AesCipher.DiskSerialReader.GetSerialNumber()
            Catch
                hardwareId = ResourceStrings.GetString(14246)
            End Try
        End If
        Return hardwareId
    End Function

    ''' <summary>
    ''' Cached result of GetBoardSerial, shared by ComposeIdentifierV2, ComposeIdentifierV3 and
    ''' ComposeHashedIdentifier.
    ''' </summary>
    Private Shared boardSerial As String


    Private Shared boardSerialRead As Boolean

    ''' <summary>
    ''' Takes the first non-empty value of one property across the instances of a WMI class. The
    ''' read flag is set after the Try block, so an exception in the query still marks the value as
    ''' read and leaves boardSerial as Nothing. Because VB's = treats Nothing as equal to
    ''' String.Empty, the check below turns that into "".
    ''' </summary>
    Private Shared Function GetBoardSerial() As String

        If boardSerialRead = False Then
            Try
                Dim a As String = String.Empty
                Dim mc As New ManagementClass(ResourceStrings.GetString(14280))
                Dim moc As ManagementObjectCollection = mc.GetInstances
                For Each mo As ManagementObject In moc
                    If a = String.Empty Then
                        Try
                            ' A Nothing value makes ToString throw, and the Catch then skips that
                            ' instance.
                            a = mo.Properties.Item(ResourceStrings.GetString(14314)).Value.ToString
                            If a.Length = 0 Then
                                a = String.Empty
                            Else
                                Exit For
                            End If
                        Catch
                        End Try
                    End If
                Next mo
                boardSerial = a
            Catch
            End Try
            boardSerialRead = True
        End If
        If (boardSerial = String.Empty) Then
            boardSerial = ""
        End If
        Return boardSerial
    End Function

    Private Shared systemSerial As String

    Private Shared systemSerialRead As Boolean

    ''' <summary>
    ''' Runs the same first-non-empty scan as GetBoardSerial on another resource-named class and
    ''' property. Here the local a is assigned to systemSerial even when the query throws, so a
    ''' failure caches String.Empty directly.
    ''' </summary>
    Private Shared Function GetSystemSerial() As String

        If systemSerialRead = False Then
            Dim a As String = String.Empty

            Try
                If (a = String.Empty) Then
                    Dim mc As New ManagementClass(ResourceStrings.GetString(14340))
                    Dim moc As ManagementObjectCollection = mc.GetInstances

                    For Each mo As ManagementObject In moc
                        If a = String.Empty Then
                            Try
                                a = mo.Properties.Item(ResourceStrings.GetString(14382)).Value.ToString
                                If a.Length = 0 Then
                                    a = String.Empty
                                Else
                                    Exit For
                                End If
                            Catch : End Try
                        End If
                    Next mo
                End If
            Catch : End Try

            systemSerial = a
            systemSerialRead = True
        End If
        If (systemSerial = String.Empty) Then
            systemSerial = ""
        End If

        Return systemSerial
    End Function

    Private Shared adapterAddress As String

    Private Shared adapterAddressRead As Boolean

    ''' <summary>
    ''' Picks the first instance where one property is present, a second converts to True and a
    ''' third is present. It then takes a property's text with every occurrence of a resource
    ''' substring removed. The emptiness test sits at the top of the loop, so the scan ends on the
    ''' iteration after a non-empty result. A value that is empty after removal lets the scan
    ''' continue.
    ''' </summary>
    Private Shared Function GetAdapterAddress() As String

        If adapterAddressRead = False Then
            Try
                Dim s As String = String.Empty
                Dim mc As New ManagementClass(ResourceStrings.GetString(14410))
                Dim moc As ManagementObjectCollection = mc.GetInstances
                For Each mo As ManagementObject In moc

                    If (Not s = String.Empty) Then
                        Exit For
                    End If
                    Try
                        ' CType throws for a value that cannot convert to Boolean, and the Catch
                        ' then skips that instance.
                        If (Not (mo(ResourceStrings.GetString(14480)) Is Nothing)) AndAlso (CType(mo(ResourceStrings.GetString(14502)), Boolean)) AndAlso (Not (mo(ResourceStrings.GetString(14524)) Is Nothing)) Then

                            s = mo(ResourceStrings.GetString(14548)).ToString

                            s = s.Replace(ResourceStrings.GetString(14572), "")

                        End If
                    Catch
                    End Try
                Next mo
                adapterAddress = s
            Catch
            End Try
            adapterAddressRead = True
        End If
        If (adapterAddress = String.Empty) Then
            adapterAddress = ""
        End If

        Return adapterAddress
    End Function

    Private Shared volumeOrAdapterId As String

    Private Shared volumeOrAdapterIdRead As Boolean

    ''' <summary>
    ''' Prefers AesCipher.GetVolumeId and falls back to a scan like GetAdapterAddress only when that
    ''' returns an empty string. The fallback also requires the chosen property's text to be
    ''' non-empty, and it upper-cases the result before removing a resource substring.
    ''' </summary>
    Private Shared Function GetVolumeOrAdapterId() As String

        If volumeOrAdapterIdRead = False Then
            Try
                Dim id As String = Global.Configuration.AesCipher.GetVolumeId()
                ' A Nothing result makes id.Length throw here, and control goes to the outer
                ' Catch.
                If id.Length = 0 Then
                    id = String.Empty
                    Dim mc As New ManagementClass(ResourceStrings.GetString(14578))
                    Dim moc As ManagementObjectCollection = mc.GetInstances
                    For Each mo As ManagementObject In moc

                        If (Not id = String.Empty) Then
                            Exit For
                        End If
                        Try
                            If (Not (mo(ResourceStrings.GetString(14648)) Is Nothing)) AndAlso (CType(mo(ResourceStrings.GetString(14670)), Boolean)) AndAlso (Not (mo(ResourceStrings.GetString(14692)) Is Nothing)) AndAlso (mo(ResourceStrings.GetString(14716)).ToString.Length > 0) Then

                                id = mo(ResourceStrings.GetString(14740)).ToString.ToUpper

                                id = id.Replace(ResourceStrings.GetString(14764), "")

                            End If
                        Catch
                        End Try
                    Next mo
                End If
                ' If AesCipher.GetVolumeId throws, this line is skipped. The check below then
                ' turns the unset value into "".
                volumeOrAdapterId = id

            Catch
            End Try
            volumeOrAdapterIdRead = True
        End If
        If (volumeOrAdapterId = String.Empty) Then
            volumeOrAdapterId = ""
        End If

        Return volumeOrAdapterId
    End Function

    Private Shared processorDiskId As String

    Private Shared processorDiskIdRead As Boolean

    ''' <summary>
    ''' Joins the cached processor id and disk signature with a separator. Both sub-getters return
    ''' "" on failure, and the separator is kept even when either part is empty.
    ''' </summary>
    Private Shared Function GetProcessorDiskId() As String

        If processorDiskIdRead = False Then
            Try
                processorDiskId = GetProcessorId() & ResourceStrings.GetString(14770) & GetDiskSignature()
            Catch
            End Try
            processorDiskIdRead = True
        End If
        If (processorDiskId = String.Empty) Then
            processorDiskId = ""
        End If
        Return processorDiskId
    End Function

    Private Shared processorDiskBoardId As String


    Private Shared processorDiskBoardIdRead As Boolean

    ''' <summary>
    ''' Works like GetProcessorDiskId with the base board id appended after a second separator. Both
    ''' composites reuse the same cached processor id and disk signature, so those sources are
    ''' queried once however many identifiers are built.
    ''' </summary>
    Private Shared Function GetProcessorDiskBoardId() As String

        If processorDiskBoardIdRead = False Then
            Try
                processorDiskBoardId = GetProcessorId() & ResourceStrings.GetString(14776) & GetDiskSignature() & ResourceStrings.GetString(14782) & GetBaseBoardId()
            Catch
            End Try
            processorDiskBoardIdRead = True
        End If
        If (processorDiskBoardId = String.Empty) Then
            processorDiskBoardId = ""
        End If

        Return processorDiskBoardId
    End Function


    ''' <summary>
    ''' Filled by ReadProcessorId and shared by both composite getters.
    ''' </summary>
    Private Shared processorId As String

    Private Shared processorIdRead As Boolean

    ''' <summary>
    ''' Caches the result of ReadProcessorId on the first call. ReadProcessorId catches every
    ''' exception, so the flag is set after one attempt, including when the result is empty.
    ''' </summary>
    Private Shared Function GetProcessorId() As String
        If Not processorIdRead Then
            processorId = ReadProcessorId()
            processorIdRead = True
        End If
        Return processorId
    End Function

    ''' <summary>
    ''' Returns the first non-empty value of a property over the instances of a WMI class. It
    ''' returns "" when no instance has such a value or when the query itself throws. Exceptions on
    ''' one instance are swallowed, so a single unreadable instance does not end the scan.
    ''' </summary>
    Private Shared Function ReadProcessorId() As String
        Try
            Dim c As String = String.Empty
            Dim mc As New ManagementClass(ResourceStrings.GetString(14788))
            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc
                Try
                    If (Not (mo.Properties.Item(ResourceStrings.GetString(14822)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(14840)).Value Is Nothing)) Then
                        If (c = String.Empty) Then
                            c = mo.Properties.Item(ResourceStrings.GetString(14858)).Value.ToString
                            If c.Length = 0 Then
                                c = String.Empty
                            Else
                                Exit For
                            End If
                        End If
                    End If
                Catch
                End Try
            Next mo
            If (c = String.Empty) Then
                c = ""
            End If
            Return c
        Catch
            Return ""
        End Try
    End Function

    Private Shared diskSignature As String

    Private Shared diskSignatureRead As Boolean

    ''' <summary>
    ''' Uses the same one-time caching as GetProcessorId, for the disk signature.
    ''' </summary>
    Private Shared Function GetDiskSignature() As String
        If Not diskSignatureRead Then
            diskSignature = ReadDiskSignature()
            diskSignatureRead = True
        End If
        Return diskSignature
    End Function

    ''' <summary>
    ''' Runs the same first-non-empty scan as ReadProcessorId, with the emptiness test folded into
    ''' the property checks. It returns "" on any failure of the query.
    ''' </summary>
    Private Shared Function ReadDiskSignature() As String
        Try
            Dim c As String = String.Empty

            Dim mc As New ManagementClass(ResourceStrings.GetString(14876))

            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc
                Try
                    If c = String.Empty AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(14910)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(14938)).Value Is Nothing)) Then
                        c = mo.Properties.Item(ResourceStrings.GetString(14966)).Value.ToString
                        If c.Length = 0 Then
                            c = String.Empty
                        Else
                            Exit For
                        End If
                    End If
                Catch
                End Try
            Next mo
            If (c = String.Empty) Then
                c = ""
            End If
            Return c
        Catch
            Return ""
        End Try
    End Function

    Private Shared baseBoardId As String

    Private Shared baseBoardIdRead As Boolean

    ''' <summary>
    ''' Uses the same one-time caching as GetProcessorId, for the base board id, which is used only
    ''' by GetProcessorDiskBoardId.
    ''' </summary>
    Private Shared Function GetBaseBoardId() As String
        If Not baseBoardIdRead Then
            baseBoardId = ReadBaseBoardId()
            baseBoardIdRead = True
        End If
        Return baseBoardId
    End Function

    ''' <summary>
    ''' Follows the same pattern as ReadDiskSignature; only the resource-named class and property
    ''' differ.
    ''' </summary>
    Private Shared Function ReadBaseBoardId() As String
        Try
            Dim c As String = String.Empty
            Dim mc As New ManagementClass(ResourceStrings.GetString(14994))

            Dim moc As ManagementObjectCollection = mc.GetInstances
            For Each mo As ManagementObject In moc

                Try
                    If c = String.Empty AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(15028)) Is Nothing)) AndAlso (Not (mo.Properties.Item(ResourceStrings.GetString(15056)).Value Is Nothing)) Then
                        c = mo.Properties.Item(ResourceStrings.GetString(15084)).Value.ToString
                        If c.Length = 0 Then
                            c = String.Empty
                        Else
                            Exit For
                        End If
                    End If
                Catch
                End Try
            Next mo
            If (c = String.Empty) Then
                c = ""
            End If
            Return c
        Catch
            Return ""
        End Try
    End Function


#End Region


End Class
End Namespace
