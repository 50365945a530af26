Namespace Global

''' <summary>
''' The program's hidden strings. Their text is not part of this build: each call returns the
''' number it is given, as text.
''' </summary>
Friend NotInheritable Class StringLookup

    Public Shared Function a(ByVal n As Integer) As String
        Return n.ToString()
    End Function

    Public Shared Function GetString(ByVal n As Integer) As String
        Return n.ToString()
    End Function

End Class

End Namespace
