' Checks the system report against the WMI stub's view of this machine. The report's bytes must
' match INI text built from the first Win32_Processor and Win32_DiskPartition instances, and the
' saved report file must equal the serialized document gathered again.
Imports System.IO
Imports System.Management
Imports System.Text
Imports NUnit.Framework
Imports Configuration

<TestFixture>
Public Class ReportTests
    ' The named property of the class's first instance as text, or Nothing without an instance.
    Private Shared Function FirstValue(ByVal className As String, ByVal propertyName As String) As String
        For Each item As ManagementObject In New ManagementClass(className).GetInstances()
            ' Nothing means the class has no instances, while a property that is Nothing gives an
            ' empty string, so a machine with no partitions can be told from a blank property.
            Return If(item.Properties(propertyName).Value Is Nothing, "", item.Properties(propertyName).Value.ToString())
        Next
        Return Nothing
    End Function

    <Test>
    Public Sub ReportHoldsTheProcessorAndPartitionSectionsOfThisMachine()
        Dim expected As New StringBuilder()
        Dim processorName As String = FirstValue("Win32_Processor", "Name")
        Assert.IsNotNull(processorName)
        ' The section and key names are the report's own, not the WMI property names: ProcessorId
        ' appears twice, as Processor ID and as CPU ID.
        expected.AppendLine("[Win32_processor]").AppendLine("Name=" & processorName)
        expected.AppendLine("Description=" & FirstValue("Win32_Processor", "Description"))
        expected.AppendLine("Processor ID=" & FirstValue("Win32_Processor", "ProcessorId"))
        expected.AppendLine("[CPU Info]").AppendLine("CPU ID=" & FirstValue("Win32_Processor", "ProcessorId"))
        If FirstValue("Win32_DiskPartition", "Size") IsNot Nothing Then
            expected.AppendLine("[Win32_DiskPartition]").AppendLine("Size=" & FirstValue("Win32_DiskPartition", "Size"))
            expected.AppendLine("Description=" & FirstValue("Win32_DiskPartition", "Description"))
            expected.AppendLine("Disk Serial No.=" & FirstValue("Win32_DiskPartition", "DiskIndex"))
        End If
        Dim cipher As New AesCipher()
        ' The UTF-8 decoding matches the default StreamWriter encoding, which writes no byte order
        ' mark, and AppendLine's Environment.NewLine matches the default line ending of WriteLine.
        Assert.AreEqual(expected.ToString(), Encoding.UTF8.GetString(cipher.CollectSystemInfoReport()))
    End Sub

    <Test>
    Public Sub SavedReportIsTheDocumentThatWasGathered()
        Dim filePath As String = Path.GetTempFileName()
        Try
            AesCipher.SaveSystemInfoReport(filePath)
            ' The document is gathered a second time here, so both gatherings must give identical
            ' bytes.
            Assert.AreEqual(ProfileState.SerializeDocument(AesCipher.CollectDeviceInfo()), File.ReadAllBytes(filePath))
        Finally
            File.Delete(filePath)
        End Try
    End Sub
End Class
