''' <summary>
''' Lookup of this assembly's hidden strings. The text is not held here: each call gives back the
''' number it was asked for.
''' </summary>
Friend NotInheritable Class StringTable

    Private Sub New()
    End Sub

    Friend Shared Function a(ByVal n As Integer) As String
        Return n.ToString()
    End Function

    Friend Shared Function GetString(ByVal n As Integer) As String
        Return n.ToString()
    End Function

End Class
