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

    ''' <summary>
    ''' The hidden texts that the code reads as constants: each gives its own number as text.
    ''' </summary>
    Friend NotInheritable Class Resource
        Friend Const _917039046 As String = "917039046"
        Friend Const _917047189 As String = "917047189"
        Friend Const _917052641 As String = "917052641"
        Friend Const _917075266 As String = "917075266"
        Friend Const _917075274 As String = "917075274"
        Friend Const _917075309 As String = "917075309"
        Friend Const _917075314 As String = "917075314"
    End Class
End Namespace
