' Stand-in for the hidden string table: the program reads its literal strings and guard flags
' from a table that it hides from a reader, and that table is not in these files. This class
' holds no table and decodes nothing: every text is empty and every flag is clear.
Namespace Configuration
    Friend NotInheritable Class Strings
        Private Sub New()
        End Sub

        Friend Shared Function GetString(ByVal id As Integer) As String
            Return String.Empty
        End Function

        Friend Shared Function Decode(ByVal id As Integer) As String
            Return String.Empty
        End Function

        Friend Shared Function Flag(ByVal id As Integer) As Boolean
            Return False
        End Function
    End Class
End Namespace
