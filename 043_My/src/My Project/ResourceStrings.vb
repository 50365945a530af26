''' <summary>
''' Lookup of this program's hidden strings. The text is not held here: each call gives back the
''' number it was asked for.
''' </summary>
Friend NotInheritable Class ResourceStrings

    Private Sub New()
    End Sub

    Friend Shared Function GetString(ByVal n As Integer) As String
        Return n.ToString()
    End Function

End Class
