' Stand-in for WMI (System.Management), a Windows service that this machine lacks and that
' Mono's System.Management does not implement. It answers the two classes the library reads
' from this machine: Win32_Processor from /proc/cpuinfo and Win32_DiskPartition from
' /sys/block. A property it can't read is Nothing, and any other class has no instances.
Imports System.IO

Namespace System.Management
    Public Class ManagementClass
        Private ReadOnly _path As String

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        ''' <summary>
        ''' An unknown class gives an empty collection in this stub, unlike WMI, which throws
        ''' ManagementException for an invalid class when the query is enumerated.
        ''' </summary>
        Public Function GetInstances() As ManagementObjectCollection
            Dim instances As New List(Of ManagementObject)
            If String.Equals(_path, "Win32_Processor", StringComparison.OrdinalIgnoreCase) Then
                ReadProcessors(instances)
            ElseIf String.Equals(_path, "Win32_DiskPartition", StringComparison.OrdinalIgnoreCase) Then
                ReadPartitions(instances)
            End If
            Return New ManagementObjectCollection(instances)
        End Function

        ' The CPUID leaf 1 EDX feature bits, by the names /proc/cpuinfo gives them, from bit 0.
        Private Shared ReadOnly EdxFlags As String() = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", "", "sep", "mtrr", "pge", "mca", "cmov",
            "pat", "pse36", "pn", "clflush", "", "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe"}

        ' One instance for each physical processor, read from its first block in /proc/cpuinfo.
        Private Shared Sub ReadProcessors(ByVal instances As List(Of ManagementObject))
            If Not File.Exists("/proc/cpuinfo") Then Return
            Dim seen As New List(Of String)
            For Each block As String In File.ReadAllText("/proc/cpuinfo").Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim fields As New Dictionary(Of String, String)
                For Each line As String In block.Split(ChrW(10))
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon > 0 Then fields(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                Next
                Dim physical As String = Nothing
                fields.TryGetValue("physical id", physical)
                If fields.Count = 0 OrElse seen.Contains(physical & "") Then Continue For
                seen.Add(physical & "")

                Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                Dim name As String = Nothing
                If fields.TryGetValue("model name", name) Then values("Name") = name
                Dim family, model, stepping As Integer
                If Integer.TryParse(Field(fields, "cpu family"), family) AndAlso Integer.TryParse(Field(fields, "model"), model) _
                        AndAlso Integer.TryParse(Field(fields, "stepping"), stepping) Then
                    Dim architecture As String = "x86"
                    If Environment.Is64BitOperatingSystem Then
                        If Field(fields, "vendor_id") = "GenuineIntel" Then architecture = "Intel64"
                        If Field(fields, "vendor_id") = "AuthenticAMD" Then architecture = "AMD64"
                    End If
                    values("Description") = architecture & " Family " & family & " Model " & model & " Stepping " & stepping
                    ' The processor signature as CPUID leaf 1 gives it in EAX, after the EDX
                    ' feature bits that the flags line names.
                    Dim signature As Integer = stepping Or ((model And &HF) << 4) Or (Math.Min(family, 15) << 8) _
                        Or ((model >> 4) << 16) Or (Math.Max(family - 15, 0) << 20)
                    Dim features As UInteger = 0UI
                    Dim flags As New List(Of String)(Field(fields, "flags").Split(" "c))
                    For bit As Integer = 0 To EdxFlags.Length - 1
                        If EdxFlags(bit).Length > 0 AndAlso flags.Contains(EdxFlags(bit)) Then features = features Or (1UI << bit)
                    Next
                    values("ProcessorId") = features.ToString("X8") & signature.ToString("X8")
                End If
                instances.Add(New ManagementObject(values))
            Next
        End Sub

        ' One instance for each partition of each disk that has a device behind it, in name order.
        Private Shared Sub ReadPartitions(ByVal instances As List(Of ManagementObject))
            If Not Directory.Exists("/sys/block") Then Return
            Dim disks As String() = Directory.GetDirectories("/sys/block")
            Array.Sort(disks, StringComparer.Ordinal)
            Dim diskIndex As Integer = 0
            For Each disk As String In disks
                If Not Directory.Exists(Path.Combine(disk, "device")) Then Continue For
                Dim partitions As New List(Of String)
                For Each entry As String In Directory.GetDirectories(disk)
                    If File.Exists(Path.Combine(entry, "partition")) Then partitions.Add(entry)
                Next
                partitions.Sort(Function(a, b) CInt(File.ReadAllText(Path.Combine(a, "partition"))).CompareTo(CInt(File.ReadAllText(Path.Combine(b, "partition")))))
                For Each partition As String In partitions
                    Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    values("Size") = CULng(File.ReadAllText(Path.Combine(partition, "size")).Trim()) * 512UL
                    values("DiskIndex") = CUInt(diskIndex)
                    instances.Add(New ManagementObject(values))
                Next
                diskIndex += 1
            Next
        End Sub

        Private Shared Function Field(ByVal fields As Dictionary(Of String, String), ByVal key As String) As String
            Dim value As String = Nothing
            fields.TryGetValue(key, value)
            Return value & ""
        End Function
    End Class

    ''' <summary>
    ''' This collection only enumerates. The System.Management one also has Count and implements
    ''' IDisposable, so code that reads Count or wraps it in Using builds only against the library.
    ''' </summary>
    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly _instances As List(Of ManagementObject)

        Friend Sub New(ByVal instances As List(Of ManagementObject))
            _instances = instances
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _instances.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Private ReadOnly _properties As PropertyDataCollection

        Friend Sub New(ByVal values As Dictionary(Of String, Object))
            _properties = New PropertyDataCollection(values)
        End Sub

        Public ReadOnly Property Properties() As PropertyDataCollection
            Get
                Return _properties
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return _properties(name).Value
            End Get
        End Property
    End Class

    Public Class PropertyDataCollection
        Private ReadOnly _values As Dictionary(Of String, Object)

        Friend Sub New(ByVal values As Dictionary(Of String, Object))
            _values = values
        End Sub

        ''' <summary>
        ''' A property name missing from the values gives a PropertyData whose Value is Nothing
        ''' here. System.Management instead throws ManagementException for a property the class
        ''' lacks, and ManagementObject.Item takes on this behaviour through its lookup.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As PropertyData
            Get
                Dim value As Object = Nothing
                _values.TryGetValue(name, value)
                Return New PropertyData(value)
            End Get
        End Property
    End Class

    Public Class PropertyData
        Private ReadOnly _value As Object

        Friend Sub New(ByVal value As Object)
            _value = value
        End Sub

        Public ReadOnly Property Value() As Object
            Get
                Return _value
            End Get
        End Property
    End Class
End Namespace
