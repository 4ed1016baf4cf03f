' Stand-in for the hidden resource string table: the program reads resource names, keys and
' separators from a table that it hides from a reader, and that table is not in these files.
' This class holds no table and decodes nothing: every text is empty.
Namespace Resources2
    Friend NotInheritable Class ResourceStrings
        Private Sub New()
        End Sub

        Friend Shared Function GetString(ByVal id As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
