''' <summary>
''' Names of the payments book; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class PaymentsFacturak
    Public Const BookName As String = "BookName"
End Class
