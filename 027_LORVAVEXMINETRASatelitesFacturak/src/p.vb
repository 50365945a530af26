Namespace Global
    ''' <summary>
    ''' Look-up of the library's hidden texts. The texts are not part of this code: the number asked
    ''' for is returned as text.
    ''' </summary>
    Friend NotInheritable Class p
        Private Sub New()
        End Sub

        Friend Shared Function a(ByVal n As Integer) As String
            Return n.ToString()
        End Function
    End Class
End Namespace
