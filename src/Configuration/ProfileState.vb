Imports System.IO

Namespace Configuration
    Friend NotInheritable Class ProfileState
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Returns the text that the document's Save writes, as bytes.
        ''' </summary>
        Friend Shared Function SerializeDocument(ByVal document As ConfigSource) As Byte()
            Dim buffer As New MemoryStream()
            document.Save(New StreamWriter(buffer))
            Return buffer.ToArray()
        End Function
    End Class
End Namespace
