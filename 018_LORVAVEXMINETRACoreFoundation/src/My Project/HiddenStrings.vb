Namespace Global
    ''' <summary>
    ''' Lookup of the assembly's hidden strings. The strings themselves are not part of the code,
    ''' so a lookup gives back the number it was asked for.
    ''' </summary>
    Friend NotInheritable Class p
        Friend Shared Function a(ByVal n As Integer) As String
            Return n.ToString()
        End Function
    End Class

    ''' <summary>
    ''' Second lookup of hidden strings, used by the entity objects; it also gives back the number.
    ''' </summary>
    Friend NotInheritable Class n
        Friend Shared Function a(ByVal n As Integer) As String
            Return n.ToString()
        End Function
    End Class
End Namespace
