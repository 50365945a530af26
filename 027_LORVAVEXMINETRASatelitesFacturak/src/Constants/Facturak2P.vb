''' <summary>
''' Names of the Facturak books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Facturak2P
    Public Const BookName As String = "BookName"
End Class
