''' <summary>
''' Replaces each occurrence of a fixed marker sequence with an ampersand.
''' </summary>
Public NotInheritable Class Utils

    Public Shared Function Decode(ByRef input As String) As String
        Return input.Replace("\\3b'", "&")
    End Function
End Class
