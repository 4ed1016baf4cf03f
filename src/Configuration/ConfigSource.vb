Imports System.IO

Namespace Configuration
    ''' <summary>
    ''' A report document: its sections in the order they were added, saved as INI-style text.
    ''' </summary>
    Friend NotInheritable Class ConfigSource
        Private ReadOnly _sections As New List(Of ReportSection)

        Friend Function Sections() As List(Of ReportSection)
            Return _sections
        End Function

        ''' <summary>
        ''' Writes a "[name]" line for each section and a "key=value" line for each of its values,
        ''' with " ;comment" after the value where a comment is given. The writer is flushed, so
        ''' the text is in its stream when this returns.
        ''' </summary>
        Friend Sub Save(ByVal writer As StreamWriter)
            For Each section As ReportSection In _sections
                writer.WriteLine("[" & section.Name & "]")
                For Each entry As String() In section.Values
                    If String.IsNullOrEmpty(entry(2)) Then
                        writer.WriteLine(entry(0) & "=" & entry(1))
                    Else
                        writer.WriteLine(entry(0) & "=" & entry(1) & " ;" & entry(2))
                    End If
                Next
            Next
            writer.Flush()
        End Sub
    End Class
End Namespace
