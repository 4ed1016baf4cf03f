Namespace Configuration
    ''' <summary>
    ''' One named section of a report: its key, value and comment triples in the order added.
    ''' </summary>
    Friend NotInheritable Class ReportSection
        Friend ReadOnly Name As String
        Friend ReadOnly Values As New List(Of String())

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Friend Sub AddValue(ByVal key As String, ByVal value As String, ByVal comment As String)
            Values.Add(New String() {key, value, comment})
        End Sub
    End Class
End Namespace
