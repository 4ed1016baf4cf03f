Imports System.Text
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Namespace Configuration
    Partial Friend NotInheritable Class AesCipher

        ' Reads the physical address of the first network adapter.
        Friend Class NetworkAdapterInfo
            Public Declare Ansi Function GetAdaptersInfo Lib "iphlpapi.dll" (ByVal adapterInfo As System.IntPtr, ByRef bufferLength As Int64) As Integer

            Friend Shared Function GetMacAddress() As String
                Dim devicemac As String = String.Empty

                Try
                    ' The buffer starts with room for one IpAdapterInfo. When that is too
                    ' small, the call writes the required size back into bufferSize.
                    Dim bufferSize As Int64 = Marshal.SizeOf(GetType(IpAdapterInfo))
                    Dim IpAdapterInfoPtr As IntPtr = Marshal.AllocHGlobal(New IntPtr(bufferSize))

                    ' Make an initial call to GetAdaptersInfo to get 
                    ' the necessary size into the bufferSize variable
                    Dim getAdapterInfoStatus As Integer = GetAdaptersInfo(IpAdapterInfoPtr, bufferSize)
                    ' 111 is the Win32 buffer-overflow status, so bufferSize now holds the size
                    ' needed for the full adapter list and the buffer is grown to match.
                    If getAdapterInfoStatus = 111 Then

                        ' Allocate memory from the unmanaged memory of the process
                        IpAdapterInfoPtr = Marshal.ReAllocHGlobal(IpAdapterInfoPtr, New IntPtr(bufferSize))

                        ' Make a second call to GetAdapters to get the data
                        getAdapterInfoStatus = GetAdaptersInfo(IpAdapterInfoPtr, bufferSize)
                    End If

                    ' Zero means success. Only the first adapter in the returned list is
                    ' marshalled; any further adapters are ignored.
                    If getAdapterInfoStatus = 0 Then

                        ' marshal the contents of the unmanaged memory pointed to by the IpAdapterInfoPtr pointer,
                        ' to a managed object of type IpAdapterInfo
                        Dim adapterInfo As IpAdapterInfo = DirectCast(Marshal.PtrToStructure(IpAdapterInfoPtr, GetType(IpAdapterInfo)), IpAdapterInfo)

                        ' AddressLength is the count of bytes to take from Address, each written as
                        ' two lowercase hex digits; for example, six bytes give a 12-character
                        ' string.
                        For i As Integer = 0 To CInt(adapterInfo.AddressLength) - 1
                            devicemac += adapterInfo.Address(i).ToString("x2")
                        Next
                        Marshal.FreeHGlobal(IpAdapterInfoPtr)
                    Else
                        Marshal.FreeHGlobal(IpAdapterInfoPtr)
                        ' Free the unmanaged memory
                    End If
                Catch
                End Try
                ' Any failure, including an exception swallowed above, ends here with an empty
                ' string rather than Nothing.
                If devicemac = String.Empty Then
                    devicemac = ""
                End If
                Return devicemac
            End Function

        End Class

        ' Reads the serial number of the first physical drive that reports one.
        Friend Class DiskSerialReader
            Private Const IoctlStorageQueryProperty As Integer = &H2D1400
            Private Const IoctlDiskQuery As Integer = &H2D0C10
            Private Const GenericRead As UInteger = &H80000000UI
            Private Const GenericWrite As UInteger = &H40000000UI
            Private Const FileShareRead As Integer = 1
            Private Const FileShareWrite As Integer = 2
            Private Const OpenExisting As Integer = 3
            Private Const InvalidHandleValue As Integer = -1
            Private Const CreateNew As Integer = 1

            <DllImport("kernel32.dll", EntryPoint:="CreateFile")>
            Private Shared Function CreateFile(ByVal fileName As String, ByVal desiredAccess As UInteger, ByVal shareMode As Integer, ByVal securityAttributes As IntPtr, ByVal creationDisposition As Integer, ByVal flagsAndAttributes As Integer, ByVal templateFile As IntPtr) As IntPtr
            End Function

            <DllImport("kernel32.dll", EntryPoint:="CloseHandle")>
            Private Shared Function CloseHandle(ByVal handle As IntPtr) As Boolean
            End Function

            <DllImport("kernel32.dll", EntryPoint:="DeviceIoControl", SetLastError:=True)>
            Friend Shared Function DeviceIoControl(ByVal device As IntPtr, ByVal ioControlCode As UInteger, ByVal inBuffer As IntPtr, ByVal inBufferSize As UInteger, <Out()> ByVal outBuffer As IntPtr, ByVal outBufferSize As UInteger, ByRef bytesReturned As UInteger, ByVal overlapped As IntPtr) As Boolean
            End Function

            ''' <summary>
            ''' Tries drive indexes 0 to 15 and returns the first non-empty serial. When none is
            ''' found or anything throws, a fixed fallback string is returned instead.
            ''' </summary>
            Friend Shared Function GetSerialNumber() As String
                Try
                    Dim driveIndex As Integer = 0
                    Dim driveCount As Integer = 16
                    For driveIndex = 0 To driveCount - 1
                        Dim devicePath As String = Strings.GetString(17474) & driveIndex.ToString()
                        Dim handle As IntPtr
                        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                            ' Access 0 opens the device only for querying its attributes, without
                            ' read or write rights. Sharing both read and write avoids blocking
                            ' other users of the disk.
                            handle = CreateFile(devicePath, 0UI, FileShareRead Or FileShareWrite, IntPtr.Zero, OpenExisting, 0, IntPtr.Zero)
                        Else
                            handle = CreateFile(Strings.GetString(17512), 0UI, 0, IntPtr.Zero, CreateNew, 0, IntPtr.Zero)
                        End If
                        If handle.ToInt32() <> InvalidHandleValue Then
                            Dim query As StoragePropertyQuery
                            query = New StoragePropertyQuery()
                            query.PropertyId = StoragePropertyId.StorageDeviceProperty
                            query.QueryType = StorageQueryType.PropertyStandardQuery
                            Dim querySize As UInteger = CUInt(Marshal.SizeOf(GetType(StoragePropertyQuery)))
                            Dim queryPtr As IntPtr = Marshal.AllocHGlobal(CInt(querySize))
                            Marshal.StructureToPtr(query, queryPtr, True)
                            Dim outBuffer As IntPtr = Marshal.AllocHGlobal(1024)
                            Dim bytesReturned As UInteger = 0UI
                            ' The reply is read into a fixed 1024-byte buffer.
                            If DeviceIoControl(handle, IoctlStorageQueryProperty, queryPtr, querySize, outBuffer, 1024UI, bytesReturned, IntPtr.Zero) Then
                                Dim header As StorageDeviceDescriptor = DirectCast(Marshal.PtrToStructure(outBuffer, GetType(StorageDeviceDescriptor)), StorageDeviceDescriptor)
                                Dim baseAddress As Long = outBuffer.ToInt64()
                                Dim serial As String = String.Empty
                                ' SerialNumberOffset is a byte offset from the start of the reply to
                                ' a null-terminated ANSI string. Zero means the reply carries no
                                ' serial.
                                If header.SerialNumberOffset <> 0UI Then
                                    serial = Marshal.PtrToStringAnsi(New IntPtr(baseAddress + header.SerialNumberOffset))
                                End If
                                ' On a hit, both buffers and the handle are released before the
                                ' early return, because the shared cleanup below is skipped.
                                If serial IsNot Nothing AndAlso serial.Length > 0 Then
                                    Marshal.FreeHGlobal(outBuffer)
                                    Marshal.FreeHGlobal(queryPtr)
                                    CloseHandle(handle)
                                    Return serial
                                End If
                            End If
                            Marshal.FreeHGlobal(outBuffer)
                            Marshal.FreeHGlobal(queryPtr)
                        End If
                        CloseHandle(handle)
                    Next
                Catch
                End Try
                Return Strings.GetString(17540)
            End Function
        End Class

        ' The start of the Windows IP_ADAPTER_INFO record that GetAdaptersInfo fills, up to the
        ' physical address.
        <StructLayout(LayoutKind.Sequential)>
        Friend Structure IpAdapterInfo
            Public NextAdapter As IntPtr
            Public ComboIndex As UInteger
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=260)>
            Public AdapterName As Byte()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=132)>
            Public Description As Byte()
            Public AddressLength As UInteger
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Public Address As Byte()
        End Structure

        ' STORAGE_PROPERTY_ID: 0 asks for the storage device descriptor.
        Friend Enum StoragePropertyId
            StorageDeviceProperty = 0
        End Enum

        ' STORAGE_QUERY_TYPE: 0 asks for the descriptor itself.
        Friend Enum StorageQueryType
            PropertyStandardQuery = 0
        End Enum

        ' The Windows STORAGE_PROPERTY_QUERY that DeviceIoControl takes.
        <StructLayout(LayoutKind.Sequential)>
        Friend Structure StoragePropertyQuery
            Public PropertyId As StoragePropertyId
            Public QueryType As StorageQueryType
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Public AdditionalParameters As Byte()
        End Structure

        ' The start of the Windows STORAGE_DEVICE_DESCRIPTOR that comes back, up to the serial
        ' number.
        <StructLayout(LayoutKind.Sequential)>
        Friend Structure StorageDeviceDescriptor
            Public Version As UInteger
            Public Size As UInteger
            Public DeviceType As Byte
            Public DeviceTypeModifier As Byte
            Public RemovableMedia As Byte
            Public CommandQueueing As Byte
            Public VendorIdOffset As UInteger
            Public ProductIdOffset As UInteger
            Public ProductRevisionOffset As UInteger
            Public SerialNumberOffset As UInteger
        End Structure

    End Class
End Namespace
